' Connects PowerPoint to timeline ActiveX controls embedded as OLE shapes and keeps them tied to
' their source files. Ribbon insertion picks a file through a hidden control, checks it, lets the
' user choose a bookmark or the play list, and places one control per chart. Shape tags record the
' file, chart ID, draw mode, step mode and focus effect. Application events hooked at startup do
' the rest: opening reads the tags back to locate files and flag each control broken or missing,
' and saving writes step mode and focus effect back into the tags. Slide show events switch
' controls between static images and open documents, and the next-slide handler reads the flags
' set on open before opening a chart.
Imports System.Console
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports NetOffice.PowerPointApi.Enums
Imports NetOffice.PowerPointApi.Tools
Imports NetOffice.OfficeApi.Tools

Imports AxTLMVIEWPRESENTATIONLib
Imports NetOffice.PowerPointApi
Imports NetOffice.OfficeApi
Imports NetOffice

''' <summary>
''' Registers under the current user's registry hive and loads its ribbon markup from the embedded
''' RibbonUI.xml resource; the Guid and ProgId identify the add-in to COM.
''' </summary>
<NetOffice.Tools.COMAddin("", "West Case Timeline ActiveX", 3),
ProgId("West Case Timeline"), NetOffice.Tools.CustomUI("TimelinePPTAddIn40.RibbonUI.xml"),
Guid("3D46670D-FEDF-4094-A122-F4C3F9129DD1"),
NetOffice.Tools.RegistryLocation(NetOffice.Tools.RegistrySaveLocation.CurrentUser)>
Public Class Addin
    Inherits NetOffice.PowerPointApi.Tools.COMAddin


#Region "Constants"
    ''' <summary>
    ''' ProgId that marks a shape as one of these timeline controls; every event handler compares
    ''' OLEFormat.ProgId against it before touching a shape.
    ''' </summary>
    Private Const ACTIVEX_NAME As String = "TLMVIEWPRESENTATION.TLMViewPresentationCtrl.1"
    Private Const TITLE As String = "West Case Timeline"
    ''' <summary>
    ''' Tag names stored on each timeline shape and matched by exact string in the insert, open,
    ''' save and next-slide code, so renaming one leaves existing saved tags unread.
    ''' </summary>
    Private Const FOCUSEFFECT As String = "FOCUSEFFECT"
    Private Const STEPMODE As String = "STEPMODE"
    Private Const CHARTID As String = "CHARTID"
    Private Const DRAWOBJECT As String = "DRAWOBJECT"
    ''' <summary>
    ''' Values of the DRAWOBJECT tag: insertion writes only PLAYLIST or BOOKMARK, while FLAG and BAR
    ''' are recognized only by the next-slide handler.
    ''' </summary>
    Private Const PLAYLIST As String = "PLAYLIST"
    ''' <summary>
    ''' Extension put after the final dot when a missing file is retried under its compressed name
    ''' by GetFileNameAsTLMZ.
    ''' </summary>
    Private Const EXT As String = "tlmz"
    Private Const FILENAME As String = "FILENAME"
    Private Const BOOKMARKNAME As String = "BOOKMARKNAME"
    Private Const BOOKMARK As String = "BOOKMARK"
    Private Const FLAG As String = "FLAG"
    Private Const BAR As String = "BAR"

    ''' <summary>
    ''' Registry location read by the launch button; its TARGETDIR value is the folder that ExeName
    ''' is combined with.
    ''' </summary>
    Private Const RegKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Minerex Calleria\West Case Timeline"
    Private Const TargetDir As String = "TARGETDIR"
    Private Const ExeName As String = "Timeline.exe"
#End Region

    ''' <summary>
    ''' Holds the ribbon handed to OnLoadRibonUI; no other code in this class assigns it.
    ''' </summary>
    Private _ribbonUI As IRibbonUI

    'Maintain the Ribbon XML here so it can be invalidated if required
    Friend Property RibbonUI() As IRibbonUI
        Get
            Return _ribbonUI
        End Get
        Private Set(ByVal value As IRibbonUI)
            _ribbonUI = value
        End Set
    End Property

    ''' <summary>
    ''' Wires the five application events that drive every timeline control after insertion, then
    ''' writes the PowerPoint version to the console.
    ''' </summary>
    Private Sub Addin_OnStartupComplete(ByRef custom As Array) Handles MyBase.OnStartupComplete
        AddHandler Application.GetActiveInstance.PresentationSaveEvent, AddressOf Addin_Application_PresentationSaveEventHandler
        AddHandler Application.GetActiveInstance.SlideShowBeginEvent, AddressOf Addin_Application_SlideShowBeginEventHandler
        AddHandler Application.GetActiveInstance.PresentationOpenEvent, AddressOf Addin_Application_PresentationOpenEventHandler
        AddHandler Application.GetActiveInstance.SlideShowEndEvent, AddressOf Addin_Application_SlideShowEndEventHandler
        AddHandler Application.GetActiveInstance.SlideShowNextSlideEvent, AddressOf Addin_Application_SlideShowNextSlideEventHandler

        Console.WriteLine(My.Resources.OnStartupCompleteMSG, Application.Version)
    End Sub

    Private Sub Addin_OnDisconnection(ByVal RemoveMode As NetOffice.Tools.ext_DisconnectMode, ByRef custom As Array) Handles MyBase.OnDisconnection
        'Does nothing right now.  May need to do something later.
    End Sub

    '<Summary> Check to see if the file exists </Summary>
    Private Function FileExists(ByRef szFile As String) As Boolean
        ' FileLen raises an error for a missing or unreadable path, which jumps to L0 and yields
        ' False; any path FileLen can measure counts as existing.
        On Error GoTo L0
        FileLen(szFile)
        Return True
L0:
        Return False
    End Function

    ''' <summary>
    ''' Builds the compressed-file name for szOrig inside folder path: the part after the last
    ''' backslash keeps that backslash and everything up to its last dot, then EXT is appended. For
    ''' path "D:\new" and szOrig "C:\old\case.tlm", szTemp becomes "\case.tlm", the dot is at
    ''' position 6, and the result is "D:\new\case.tlmz". With no backslash, or no dot after it,
    ''' szOrig comes back unchanged.
    ''' </summary>
    Private Function GetFileNameAsTLMZ(ByRef path As String, ByRef szOrig As String)
        Dim nStartLoc As Integer
        Dim nEndLoc As Integer

        Dim szTemp As String
        szTemp = szOrig
        GetFileNameAsTLMZ = szOrig
        nStartLoc = InStrRev(szTemp, "\")
        If nStartLoc > 0 Then
            szTemp = Right(szTemp, (Len(szTemp) - nStartLoc) + 1)
            nEndLoc = InStrRev(szTemp, ".")
            If nEndLoc > 0 Then
                'get filename with path
                szTemp = path & Left(szTemp, nEndLoc) & EXT
                GetFileNameAsTLMZ = szTemp
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies each timeline control's current focus effect and step mode into its shape tags as the
    ''' presentation is saved, so the open and next-slide code can restore them later.
    ''' </summary>
    Sub Addin_Application_PresentationSaveEventHandler(ByVal Pres As PowerPointApi.Presentation)
        Dim shp
        Dim objSld
        Dim obj
        For Each objSld In Pres.Slides
            For Each shp In objSld.Shapes
                If shp.Type = NetOffice.OfficeApi.Enums.MsoShapeType.msoOLEControlObject Then
                    If shp.OLEFormat.ProgId = ACTIVEX_NAME Then
                        ' The same three-part filter (OLE control object, matching ProgId, zero
                        ' verbs) guards all five event handlers, so a shape skipped by one is
                        ' skipped by all.
                        If shp.OLEFormat.ObjectVerbs.Count = 0 Then
                            ' obj is untyped and late bound, so a method name the control lacks
                            ' fails only at run time.
                            obj = shp.UnderlyingObject.OLEFormat.Object
                            shp.Tags.Delete(FOCUSEFFECT)
                            shp.Tags.Add(FOCUSEFFECT, obj.GetFocusEffect)
                            shp.Tags.Delete(STEPMODE)
                            shp.Tags.Add(STEPMODE, obj.GetStepMode)
                            ' Each timeline chart grows by 0.07 here. The open handler takes 0.07
                            ' back from each timeline chart, so the two amounts must stay equal or
                            ' charts drift in height over each save and reopen.
                            shp.Height = shp.Height + 0.07
                        End If
                    End If
                End If
            Next 'shape
        Next 'slide
    End Sub
    '<Summary>Draw static images</Summary>
    Sub Addin_Application_SlideShowBeginEventHandler(ByVal Wn As PowerPointApi.SlideShowWindow)
        ' When a show begins, every timeline control on every slide of the active presentation is
        ' drawn as a static image with argument 0; the end handler later passes 1.
        Dim shp
        Dim objSld
        Dim obj
        For Each objSld In Wn.Application.ActivePresentation.Slides
            For Each shp In objSld.Shapes
                If shp.Type = NetOffice.OfficeApi.Enums.MsoShapeType.msoOLEControlObject Then
                    If shp.OLEFormat.ProgId = ACTIVEX_NAME Then
                        If shp.OLEFormat.ObjectVerbs.Count = 0 Then
                            obj = shp.UnderlyingObject.OLEFormat.Object
                            obj.DrawStaticImage(0)
                        End If
                    End If
                End If
            Next 'shape
        Next 'slide
    End Sub

    ''' <summary>
    ''' Joins collected messages for one dialog, each followed by a blank line and numbered from 1
    ''' only when there are two or more. For ("a","b") the result is "1. a", two newlines, "2. b",
    ''' two newlines; a single entry gets no number and an empty list gives an empty string.
    ''' </summary>
    Private Function ListToCustomString(ByVal list As List(Of String)) As String
        Dim customString As String = String.Empty
        For i As Integer = 0 To list.Count - 1
            If list.Count > 1 Then
                customString += i + 1 & ". "
            End If
            customString += list(i) & Environment.NewLine & Environment.NewLine
        Next
        Return customString
    End Function

    ' Reconnect the charts on file open
    Sub Addin_Application_PresentationOpenEventHandler(ByVal Pres As PowerPointApi.Presentation)
        ' Any error stops the scan and jumps to L0, which still shows the messages collected
        ' before the failure.
        On Error GoTo L0

        ' Messages are deduplicated, so several shapes pointing at the same missing file produce
        ' one entry.
        Dim chartErrorList As New List(Of String)
        Dim nEndLoc
        Dim shp
        Dim sld
        Dim obj
        Dim szTLMFile As String
        Dim szErrMsg As String
        For Each sld In Pres.Slides
            For Each shp In sld.Shapes
                If shp.Type = NetOffice.OfficeApi.Enums.MsoShapeType.msoOLEControlObject Then
                    If shp.OLEFormat.ProgId = ACTIVEX_NAME Then
                        If shp.OLEFormat.ObjectVerbs.Count = 0 Then
                            ' must set the chart ID first before everything else!!!
                            obj = shp.UnderlyingObject.OLEFormat.Object
                            obj.SetCurrentChartId(shp.Tags.Item(CHARTID))
                            ' Any DRAWOBJECT value other than PLAYLIST selects bookmark drawing
                            ' here.
                            If shp.Tags.Item(DRAWOBJECT) = PLAYLIST Then
                                obj.SetDrawPlayList()
                            Else
                                obj.SetDrawBookmark()
                            End If

                            ' Resolution order is the stored path, then the same file name under
                            ' the presentation's folder, then that name with the tlmz extension.
                            ' For tag "C:\old\case.tlm" and Pres.Path "D:\new", the tries are
                            ' "C:\old\case.tlm", "D:\new\case.tlm" and "D:\new\case.tlmz".
                            szTLMFile = shp.Tags.Item(FILENAME)
                            If FileExists(szTLMFile) = False Then
                                ' the name of the file can be manipulated math the new folder, lets see if we can get that name to work
                                nEndLoc = InStrRev(shp.Tags.Item(FILENAME), "\")
                                If nEndLoc <> 0 Then
                                    'get filename with path
                                    szTLMFile = Pres.Path & Right(shp.Tags.Item(FILENAME), Len(shp.Tags.Item(FILENAME)) - nEndLoc + 1)
                                End If
                                ' If no candidate exists, szTLMFile keeps the last name tried,
                                ' which is still stored on the control below.
                                If FileExists(szTLMFile) = False Then
                                    szTLMFile = GetFileNameAsTLMZ(Pres.Path, szTLMFile)
                                End If

                            End If

                            ' Three outcomes set the flags: file valid and chart present clears
                            ' both, a version message or a chart ID absent from the file marks
                            ' broken, and no file at all marks missing.
                            If FileExists(szTLMFile) Then
                                szErrMsg = obj.ValidateTLMVersion(szTLMFile)
                                If szErrMsg = String.Empty Then
                                    If obj.TestChart(szTLMFile, shp.Tags.Item(CHARTID)) Then
                                        obj.SetBroken(False)
                                        obj.SetFileMissing(False)
                                    Else
                                        obj.SetBroken(True)
                                        obj.SetFileMissing(False)
                                        Dim szMsg As String = My.Resources.Chart + shp.Tags.Item(BOOKMARKNAME) + My.Resources.FromFile + shp.Tags.Item(FILENAME) + My.Resources.NotFound
                                        If (Not chartErrorList.Contains(szMsg)) Then
                                            chartErrorList.Add(szMsg)
                                        End If
                                    End If
                                Else
                                    obj.SetBroken(True)
                                    obj.SetFileMissing(False)
                                    ' Version problems are shown at once for each shape rather
                                    ' than collected, so several such shapes give several dialogs.
                                    MsgBox(szErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, TITLE)
                                End If
                            Else
                                obj.SetFileMissing(True)
                                obj.SetBroken(False)
                                ' The message quotes the path from the tag, not the candidates
                                ' that were tried.
                                Dim szMsg As String = My.Resources.UnableToOpenMSG + Environment.NewLine + "'" + shp.Tags.Item(FILENAME) + "'"
                                If (Not chartErrorList.Contains(szMsg)) Then
                                    chartErrorList.Add(szMsg)
                                End If
                            End If
                            obj.SetCurrentTLMFile(szTLMFile)
                            shp.Height = shp.Height - 0.07
                        End If
                    End If
                End If
            Next 'shape
        Next
L0:
        ' Reached both after the loops finish and after an error, so collected problems are always
        ' reported.
        If chartErrorList.Count > 0 Then
            MsgBox(ListToCustomString(chartErrorList), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, TITLE)
        End If
    End Sub
    'Release the application on exit this makes associated Powerpoint files releasable
    Sub Addin_Application_SlideShowEndEventHandler(ByVal pres As PowerPointApi.Presentation)
        ' An error ends the loop silently; controls after the failing one keep their current
        ' state.
        On Error GoTo L0
        Dim obj
        Dim shp
        Dim sld
        For Each sld In pres.Slides
            For Each shp In sld.Shapes
                If shp.Type = NetOffice.OfficeApi.Enums.MsoShapeType.msoOLEControlObject Then
                    If shp.OLEFormat.ProgId = ACTIVEX_NAME Then
                        If shp.OLEFormat.ObjectVerbs.Count = 0 Then
                            obj = shp.UnderlyingObject.OLEFormat.Object
                            obj.CloseDocument()
                            obj.DrawStaticImage(1)
                        End If
                    End If
                End If
            Next 'shape
        Next
L0:
    End Sub
    'Check to see if the chart is missing from the file system
    'if it is, do not try to open, otherwise open chart
    Sub Addin_Application_SlideShowNextSlideEventHandler(ByVal Wn As PowerPointApi.SlideShowWindow)
        ' An error ends setup of the current slide silently; shapes after the failing one are not
        ' prepared.
        On Error GoTo L0
        Dim i
        Dim nEndLoc
        Dim shp
        Dim sld As Slide
        Dim obj
        Dim szTLMFile As String

        Dim pres As Presentation
        pres = Wn.Application.ActivePresentation
        ' Get the slide where the objects are located
        sld = pres.Slides(Wn.View.Slide.SlideIndex)

        ' Only the slide now showing is processed, so each control is prepared as its slide
        ' appears.
        For Each shp In sld.Shapes
            If shp.Type = NetOffice.OfficeApi.Enums.MsoShapeType.msoOLEControlObject Then
                If shp.OLEFormat.ProgId = ACTIVEX_NAME Then
                    If shp.OLEFormat.ObjectVerbs.Count = 0 Then
                        ' Tags are applied in their stored order; shapes placed by AddNewTimeline
                        ' or AddNewTimelineSlide carry the file, then draw mode, then chart ID,
                        ' since those routines add the tags in that order.
                        obj = shp.UnderlyingObject.OLEFormat.Object
                        'loop through all the tags
                        For i = 1 To shp.Tags.Count
                            'Priority is to resolve the file path
                            If shp.Tags.Name(i) = FILENAME Then
                                ' Uses the same three-step path resolution as the open handler:
                                ' stored path, file name under the presentation folder, then the
                                ' tlmz name.
                                szTLMFile = shp.Tags.Value(i)
                                If FileExists(szTLMFile) = False Then
                                    ' the name of the file can be manipulated math the new folder, lets see if we can get that name to work
                                    nEndLoc = InStrRev(shp.Tags.Value(i), "\")
                                    If nEndLoc <> 0 Then
                                        'get filename with path
                                        szTLMFile = pres.Path & Right(shp.Tags.Value(i), Len(shp.Tags.Value(i)) - nEndLoc + 1)
                                    End If
                                End If
                                If FileExists(szTLMFile) = False Then
                                    szTLMFile = GetFileNameAsTLMZ(pres.Path, szTLMFile)
                                End If

                                obj.SetCurrentTLMFile(szTLMFile)
                            ElseIf shp.Tags.Name(i) = DRAWOBJECT Then
                                ' Values other than these four leave the control's draw mode as it
                                ' was.
                                If shp.Tags.Value(i) = FLAG Then
                                    obj.SetDrawFlagChart()
                                ElseIf shp.Tags.Value(i) = BAR Then
                                    obj.SetDrawBarChart()
                                ElseIf shp.Tags.Value(i) = PLAYLIST Then
                                    obj.SetDrawPlayList()
                                ElseIf shp.Tags.Value(i) = BOOKMARK Then
                                    obj.SetDrawBookmark()
                                End If

                            ElseIf shp.Tags.Name(i) = CHARTID Then
                                obj.SetCurrentChartId(shp.Tags.Value(i))
                            End If
                        Next
                        ' The window in front at this moment is kept in the shared hWnd field and
                        ' handed to the control as parent or focus target.
                        hWnd = GetForegroundWindow()
                        ' The broken and missing flags come from the open handler; a control with
                        ' either set is only given focus here and does not open its document.
                        If Not obj.IsChartBroken And Not obj.IsFileMissing Then
                            obj.OpenDocument()
                            obj.SetParentWnd(hWnd)
                        Else
                            obj.SetFocus(hWnd)
                        End If
                    End If
                End If
            End If
        Next 'shape
L0:

    End Sub


#Region "Ribbon Handlers"
    ''' <summary>
    ''' Places one chart on the active slide; InsertTimeLine disables the play-list option for this
    ''' path.
    ''' </summary>
    Public Sub InsertTimelineChartIntoCurrentSlide_Click(ByVal control As NetOffice.OfficeApi.IRibbonControl)
        InsertTimeLine(True)
    End Sub
    ''' <summary>
    ''' Adds charts on new slides after the active one.
    ''' </summary>
    Public Sub InsertWestCaseTimelineChart_Click(ByVal control As NetOffice.OfficeApi.IRibbonControl)
        InsertTimeLine(False)
    End Sub

    Public Sub VisitProductPage_Click(ByVal control As NetOffice.OfficeApi.IRibbonControl)
        ' A failure to start the browser is ignored without any message.
        On Error GoTo L0
        System.Diagnostics.Process.Start("http://www.dralerio.com/index.php")
L0:
    End Sub

#End Region

    ''' <summary>
    ''' Office calls this by the name given in the ribbon markup, so renaming it here breaks the
    ''' link.
    ''' </summary>
    Public Sub OnLoadRibonUI(ByVal ribbUI As NetOffice.OfficeApi.IRibbonUI)
        Me.RibbonUI = ribbUI
    End Sub

    ''' <summary>
    ''' Shows only the resource message and the failing method kind; the exception text is not
    ''' displayed.
    ''' </summary>
    Protected Overrides Sub OnError(ByVal methodKind As NetOffice.Tools.ErrorMethodKind, exception As System.Exception)
        System.Windows.Forms.MessageBox.Show(My.Resources.ErrorMsg + methodKind.ToString, TITLE)
    End Sub

    ''' <summary>
    ''' Called for registration errors; being Shared it needs no add-in instance, and it reports the
    ''' same way as OnError.
    ''' </summary>
    <NetOffice.Tools.RegisterErrorHandler()>
    Public Shared Sub RegisterErrorHandler(ByVal methodKind As NetOffice.Tools.RegisterErrorMethodKind, exception As System.Exception)
        System.Windows.Forms.MessageBox.Show(My.Resources.ErrorMsg + methodKind.ToString, TITLE)
    End Sub

    ''' <summary>
    ''' Win32 call returning the foreground window handle, stored in hWnd by the next-slide handler.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" () As Integer
    Private hWnd As Integer

    ''' <summary>
    ''' Returns the 1-based index of the slide the given document window shows, or -1 when none can
    ''' be found. The function value is set to -1 before any risky call, so an error jumping to L0
    ''' also yields -1.
    ''' </summary>
    Public Function FindActiveSlideIndex(ByVal ActiveWnd As Object) As Integer
        On Error GoTo L0
        Dim lIndex As Integer
        Dim lType
        lIndex = -1 'Not found
        FindActiveSlideIndex = lIndex
        If ActiveWnd.Presentation.Slides.Count > 0 Then
            ' Any other window kind falls through and keeps -1.
            If TypeName(ActiveWnd) = My.Resources.DocumentWindow Then
                lType = ActiveWnd.View.Type
                If lType = PpViewType.ppViewSlide OrElse lType = PpViewType.ppViewNotesPage Then
                    lIndex = ActiveWnd.View.Slide.SlideIndex
                ElseIf lType = PpViewType.ppViewNormal Then
                    ' Activating pane 2 before reading the slide also moves focus within the
                    ' user's window.
                    ActiveWnd.Panes(2).Activate()
                    lIndex = ActiveWnd.View.Slide.SlideIndex
                ElseIf lType = PpViewType.ppViewOutline Then
                    ' Outline and slide sorter views yield an index only when exactly one slide is
                    ' selected; a wider selection leaves -1.
                    If ActiveWnd.Selection.SlideRange.Count = 1 Then
                        lIndex = ActiveWnd.Selection.SlideRange.SlideIndex
                    End If
                ElseIf lType = PpViewType.ppViewSlideSorter Then
                    If ActiveWnd.Selection.Type = PpSelectionType.ppSelectionSlides Then
                        If ActiveWnd.Selection.SlideRange.Count = 1 Then
                            lIndex = ActiveWnd.Selection.SlideRange.SlideIndex
                        End If
                    End If
                End If
            End If
        End If
        Return lIndex
L0:
    End Function


    ''' <summary>
    ''' Places a timeline control on slide nSlideIndex, adding a custom-layout slide there only when
    ''' the index is past the end, and returns the slide. Tags record the parameters for the open
    ''' and next-slide handlers, and the same values are set on the control immediately.
    ''' </summary>
    Private Function AddNewTimeline(ByVal szFilename As String, ByVal szTitle As String, _
    ByVal szID As String, ByVal szType As String, _
    ByVal szStepMode As String, ByVal szFocusMode As String, ByVal nSlideIndex As Integer)
        'Called to insert into a presentation
        Dim pres As Presentation
        Dim sld As Slide
        Dim shp As PowerPointApi.Shape
        Dim obj
        pres = Application.GetActiveInstance.ActivePresentation
        If nSlideIndex > pres.Slides.Count Then
            sld = pres.Slides.Add(nSlideIndex, PpSlideLayout.ppLayoutCustom)
        Else
            sld = pres.Slides(nSlideIndex)
        End If

        ' Insert chart  into the slide and define its size
        ' The size seems to occur at a minimum size of on 1" User defined size of 0.5 this is arbitrary
        ' 0.95 added so can see the whole chart.
        shp = sld.Shapes.AddOLEObject(0.0, 0.0, pres.SlideMaster.Width / 2, pres.SlideMaster.Height * 0.95, ACTIVEX_NAME)
        ' Define object parameters
        With sld.Shapes(sld.Shapes.Count)
            .Tags.Add(FILENAME, szFilename)
            .Tags.Add(DRAWOBJECT, szType)
            .Tags.Add(BOOKMARKNAME, szTitle)
            .Tags.Add(FOCUSEFFECT, szFocusMode)
            .Tags.Add(STEPMODE, szStepMode)
            .Tags.Add(CHARTID, szID)
        End With
        obj = sld.Shapes(sld.Shapes.Count).UnderlyingObject.OLEFormat.Object
        obj.SetCurrentTLMFile(szFilename)
        obj.SetCurrentChartId(szID)
        obj.SetFocusEffect(szFocusMode)
        obj.SetStepMode(szStepMode)
        shp = Nothing
        sld.Select()
        sld.Shapes(sld.Shapes.Count).Width = Application.GetActiveInstance.ActivePresentation.SlideMaster.Width
        AddNewTimeline = sld
    End Function

    ''' <summary>
    ''' Always inserts a new title-only slide at nSlideIndex, shifting later slides down, and fills
    ''' it as AddNewTimeline does. The layout's title gets the bookmark name and is hidden, so the
    ''' slide carries a name without showing it.
    ''' </summary>
    Private Function AddNewTimelineSlide(ByVal szFilename As String, ByVal szTitle As String, _
    ByVal szID As String, ByVal szType As String, _
    ByVal szStepMode As String, ByVal szFocusMode As String, ByVal nSlideIndex As Integer)
        'Called to insert into a presentation
        Dim pres As Presentation
        Dim sld As Slide
        Dim shp As PowerPointApi.Shape
        Dim obj
        pres = Application.GetActiveInstance.ActivePresentation
        ' Create a new slide at the selected index
        pres.Slides.Add(nSlideIndex, PpSlideLayout.ppLayoutTitleOnly)
        sld = pres.Slides(nSlideIndex)
        ' Insert chart  into the slide and define its size
        ' The size seems to occur at a minimum size of on 1" User defined size of 0.5 this is arbitrary
        ' 0.95 added so can see the whole chart.
        sld.Shapes.AddOLEObject(0.0, 0.0, pres.SlideMaster.Width / 2, pres.SlideMaster.Height * 0.95, ACTIVEX_NAME)
        ' Add the bookmark to the title so the slide has a sensible name.
        sld.Shapes.Title.TextFrame.TextRange.Text = szTitle
        ' Don't let the title show up as editable in play mode.
        sld.Shapes.Title.Visible = False
        ' Define object parameters
        shp = sld.Shapes(sld.Shapes.Count)
        With shp
            .Tags.Add(FILENAME, szFilename)
            .Tags.Add(DRAWOBJECT, szType)
            .Tags.Add(BOOKMARKNAME, szTitle)
            .Tags.Add(FOCUSEFFECT, szFocusMode)
            .Tags.Add(STEPMODE, szStepMode)
            .Tags.Add(CHARTID, szID)
        End With
        obj = sld.Shapes(sld.Shapes.Count).UnderlyingObject.OLEFormat.Object
        obj.SetCurrentTLMFile(szFilename)
        obj.SetCurrentChartId(szID)
        obj.SetFocusEffect(szFocusMode)
        obj.SetStepMode(szStepMode)
        shp = Nothing
        sld.Select()
        sld.Shapes(sld.Shapes.Count).Width = Application.GetActiveInstance.ActivePresentation.SlideMaster.Width
        AddNewTimelineSlide = sld
    End Function

    ''' <summary>
    ''' Runs the whole insertion: a hidden control picks and checks a file, the user picks a
    ''' bookmark or the play list, and one control per chosen chart is placed through AddNewTimeline
    ''' or AddNewTimelineSlide.
    ''' </summary>
    Private Sub InsertTimeLine(ByVal bIntoCurrentSlide As Boolean)
        ' Any error skips the remaining steps and goes to L0, which shows it and releases the
        ' dialog and the control.
        On Error GoTo L0
        Dim SelectBkmk As SelectBookmarkDlg
        Dim i
        Dim bms As Integer
        Dim lNewSlideIndex As Integer
        Dim szFilename As String
        ' Returns before the control is created, so L0's cleanup is not needed on this path.
        If Application.GetActiveInstance.Presentations.Count = 0 Then
            MsgBox(My.Resources.NoActivePresentation, MsgBoxStyle.Exclamation, TITLE)
            Exit Sub 'No active presentations
        End If
        ' Display the select bookmarks dialog
        Dim actx As New AxTLMViewPresentation
        ' The control is never placed on a form; CreateControl lets its file and bookmark methods
        ' be called directly.
        actx.CreateControl()

        szFilename = actx.SelectFileDlg
        If szFilename = String.Empty Then
            ' An empty name ends here without a message; with no error, L0 only releases the
            ' dialog and the control.
            GoTo L0
        End If
        Dim szErrMsg As String
        ' Checks run in order: version message, structure test, minimum file version, then at
        ' least one bookmark; the first failure shows its message and skips to cleanup.
        szErrMsg = actx.ValidateTLMVersion(szFilename)
        If szErrMsg <> String.Empty Then
            MsgBox(szErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, TITLE)
            GoTo L0
        End If
        ' this is a simple sanity check to make sure it is a valid timeline file
        If (actx.TestTLMFile(szFilename) = False) Then
            MsgBox(My.Resources.InvalidTLMPfile, MsgBoxStyle.Exclamation, TITLE)
            GoTo L0
        End If
        ' this makes sure the file being opened has version 5.6 which is the oldest supported file.
        If actx.GetTLMFileVersion(szFilename) < 354 Then
            MsgBox(My.Resources.InvalidTLMPfileOlder, MsgBoxStyle.Exclamation, TITLE)
            GoTo L0
        End If
        ' if the file passes all the tests, continue
        If actx.GetNumberBookmarks <= 0 Then
            MsgBox(My.Resources.DontHaveCharts, MsgBoxStyle.Exclamation, TITLE)
            GoTo L0
        End If
        SelectBkmk = New SelectBookmarkDlg
        If bIntoCurrentSlide Then
            SelectBkmk.rdoSelectPlayList.Enabled = False
        End If

        ' Combo entries follow bookmark indexes from 0, so SelectedIndex doubles as the bookmark
        ' index used below; the first bookmark starts selected.
        SelectBkmk.cboBookmarkList.Items.Clear()
        For i = 0 To actx.GetNumberBookmarks - 1
            SelectBkmk.cboBookmarkList.Items.Add(actx.GetBookmarkName(i))
        Next
        SelectBkmk.cboBookmarkList.SelectedIndex = 0
        SelectBkmk.ShowForm()
        If SelectBkmk.m_ReturnVal = MsgBoxResult.Ok Then
            If Application.GetActiveInstance.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                lNewSlideIndex = Application.GetActiveInstance.ActiveWindow.Selection.SlideRange(1).SlideIndex + 1
            Else
                lNewSlideIndex = Application.GetActiveInstance.ActivePresentation.Slides.Count + 1
            End If
            ' FindActiveSlideIndex decides the target; when it returns -1 the last slide is used.
            lNewSlideIndex = FindActiveSlideIndex(Application.GetActiveInstance.ActiveWindow)
            If lNewSlideIndex <= 0 Then
                lNewSlideIndex = Application.GetActiveInstance.ActivePresentation.Slides.Count
            End If
            ' New-slide mode inserts after the target: with 4 slides and slide 2 active, the first
            ' new slide lands at index 3, while current-slide mode uses index 2 itself.
            If bIntoCurrentSlide = False Then
                lNewSlideIndex += 1 ' insert after this slide
            End If

            Dim szStepMode As String
            Dim szFocusMode As String
            Dim szDrawObject As String
            Dim bookmarkId As Integer
            'draw playlist
            If SelectBkmk.ShowPlayList() Then
                szStepMode = String.Empty
                szFocusMode = String.Empty
                szDrawObject = PLAYLIST
                bookmarkId = 0
                bms = actx.GetNumberBookmarks - 1
            Else
                'draw bookmark
                szStepMode = My.Resources.RightPageStep
                szFocusMode = My.Resources.Glow
                szDrawObject = BOOKMARK
                bookmarkId = SelectBkmk.cboBookmarkList.SelectedIndex
                bms = bookmarkId
            End If
            For i = bookmarkId To bms
                ' In bookmark mode the one index is always taken; in play-list mode only bookmarks
                ' for which the control returns -1, the COM True value, are placed.
                If ((SelectBkmk.ShowPlayList() = False) Or (actx.IsBookmarkInPlayList(i) = -1)) Then
                    ' handles when no chart selected to determine where to add it or chart is selected to add the last chart created
                    If bIntoCurrentSlide = False Then
                        ' a new slide is created so add the next chart
                        AddNewTimelineSlide(szFilename, actx.GetBookmarkName(i), actx.GetChartID(i), szDrawObject, szStepMode, szFocusMode, lNewSlideIndex)
                    Else
                        ' adding to the current slide so use last created index to add next chart.
                        AddNewTimeline(szFilename, actx.GetBookmarkName(i), actx.GetChartID(i), szDrawObject, szStepMode, szFocusMode, lNewSlideIndex)
                    End If
                    ' Each placed chart advances the index, so play-list charts land on
                    ' consecutive new slides in bookmark order.
                    lNewSlideIndex += 1
                End If
            Next i
        End If
L0:
        ' Reached on success, after a failed check via GoTo, and on errors; only errors show text
        ' here.
        If Err.Number <> 0 Then
            MsgBox(My.Resources.ErrorMsg + Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, TITLE)
        End If
        ' Both objects are disposed on every path that reaches L0.
        If SelectBkmk IsNot Nothing Then SelectBkmk.Dispose()
        SelectBkmk = Nothing
        If actx IsNot Nothing Then actx.Dispose()
        actx = Nothing
    End Sub
#Region "Ribbon Callback"
    ''' <summary>
    ''' Starts the installed desktop application found through RegKey and TargetDir.
    ''' </summary>
    Public Sub LaunchWestCaseTimeline_Click(ByVal control As NetOffice.OfficeApi.IRibbonControl)
        On Error GoTo L0
        Dim installPath As String
        ' With the key or value absent, GetValue returns Nothing. Path.Combine then throws, and
        ' the handler shows the error at L0 without starting anything.
        installPath = My.Computer.Registry.GetValue(RegKey, TargetDir, Nothing)
        Dim appPath As String
        appPath = System.IO.Path.Combine(installPath, ExeName)
        System.Diagnostics.Process.Start(appPath)
L0:
        If Err.Number <> 0 Then
            MsgBox(My.Resources.ErrorMsg + Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, TITLE)
        End If
    End Sub

    ''' <summary>
    ''' Ribbon image callback; each call makes a new Bitmap copy of the icon resource.
    ''' </summary>
    Public Function GetImage(ByVal control As NetOffice.OfficeApi.IRibbonControl) As System.Drawing.Bitmap

        Return New System.Drawing.Bitmap(My.Resources.TLM_ICON)
    End Function
#End Region
End Class
