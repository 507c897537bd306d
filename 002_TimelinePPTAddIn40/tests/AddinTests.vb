Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports NetOffice.PowerPointApi
Imports NetOffice.PowerPointApi.Enums

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A control of another kind, for a slide that holds more than timeline charts.</summary>
<ProgId("Tests.OtherControl")>
Public Class OtherControl
End Class

''' <summary>
''' Runs the add-in in the host program of stubs/PowerPoint, as PowerPoint joins it: each test
''' starts the host, which connects the add-in to a new Application, then drives it through the
''' host's commands and the Application's events.
''' </summary>
Public Class AddinTests
    ''' <summary>
    ''' ProgID of the chart control: AddChart creates shapes of it, and Reopen reads each shape's
    ''' object back through OLEFormat.
    ''' </summary>
    Private Const CONTROL As String = "TLMVIEWPRESENTATION.TLMViewPresentationCtrl.1"
    ''' <summary>
    ''' Shared by every test of one run, so the registry path set in the shared constructor and each
    ''' test's folder sit under one fresh directory.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "addintests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder under Root and
    ''' file names such as case.tlm or talk.xml never clash between tests.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Root, Guid.NewGuid().ToString("N"))
    Private ReadOnly _output As New StringWriter
    Private ReadOnly _host As PowerPoint.Host

    ''' <summary>
    ''' Gives the window handle that the slide-show test expects the charts to report as their
    ''' parent or focus window.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" () As Integer

    Shared Sub New()
        ' The machine's registry lives in the tests' folder. The user's can't be written at all
        ' (test.runsettings gives a home where nothing can be), so registering the add-in fails.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
    End Sub

    ''' <summary>
    ''' Console output is captured only while the host is built, so _output holds the add-in's
    ''' startup lines; the Finally restores the console even if the host throws.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_folder)
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(_output)
        Try
            _host = New PowerPoint.Host("West Case Timeline", _output)
        Finally
            System.Console.SetOut(console)
        End Try
    End Sub

    ''' <summary>
    ''' Read anew each time, so after "new" or "open" it always gives the presentation the host made
    ''' current.
    ''' </summary>
    Private ReadOnly Property Pres As Presentation
        Get
            Return _host.Application.ActivePresentation
        End Get
    End Property

    ''' <summary>A timeline file of these lines in the test's folder.</summary>
    Private Function Timeline(name As String, ParamArray lines() As String) As String
        ' WriteAllLines replaces an existing file, so
        ' InsertRefusesMissingPresentationAndUnusableFiles can write try.tlm again for each case.
        Dim file As String = Path.Combine(_folder, name)
        System.IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Private Function CaseFile() As String
        ' A 400 header and three tab-separated entries of id, name and flag: a playlist insert
        ' makes slides only for the entries flagged 1 (Arrival id 1, Verdict id 3), while index 1
        ' of the chooser gives Hearing with id 2.
        Return Timeline("case.tlm", "TLM 400", "1" & vbTab & "Arrival" & vbTab & "1", "2" & vbTab & "Hearing" & vbTab & "0", "3" & vbTab & "Verdict" & vbTab & "1")
    End Function

    ''' <summary>A timeline chart on the slide, tagged as the add-in tags one.</summary>
    Private Function AddChart(slide As Slide, file As String, chartId As Integer, Optional drawObject As String = "PLAYLIST") As Shape
        ' Charts are 960 by 500, which the tests compare against: saving gives 500.07 and
        ' reopening gives 500 again.
        Dim chart As Shape = slide.Shapes.AddOLEObject(0, 0, 960, 500, CONTROL)
        chart.Tags.Add("FILENAME", file)
        chart.Tags.Add("DRAWOBJECT", drawObject)
        chart.Tags.Add("BOOKMARKNAME", "Chart" & chartId)
        chart.Tags.Add("CHARTID", CStr(chartId))
        Return chart
    End Function

    ''' <summary>Saves the presentation beside the test's files, opens it again and gives its controls.</summary>
    Private Function Reopen(ParamArray answers() As Action(Of Form)) As List(Of Object)
        ' The presentation is saved into the test's folder, so the open step can find timeline
        ' files beside it when their tagged paths no longer exist.
        Dim file As String = Path.Combine(_folder, "talk.xml")
        _host.Execute("save " & file)
        ' Answers go to the dialogs that opening shows, in order, and Answering fails if any
        ' answer is left unused.
        Answering(Sub() _host.Execute("open " & file), answers)
        ' Objects come slide by slide, then shape by shape, so index 0 is the first chart added to
        ' slide 1.
        Return (From slide As Slide In Pres.Slides, shape As Shape In slide.Shapes Select shape.OLEFormat.Object).ToList()
    End Function

    ''' <summary>Makes an executable script that touches marker.</summary>
    Private Shared Sub Script(file As String, marker As String)
        ' The parent folders are created because VisitOpensProductPage builds a nested path from
        ' the parts of an address.
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        System.IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        ' Without the execute bit the shell script could not be run in place of a program.
        Process.Start("chmod", "+x '" & file & "'").WaitForExit()
    End Sub

    ''' <summary>
    ''' Started programs run on their own, so the marker is polled 50 times at 100 ms, about five
    ''' seconds, before giving up.
    ''' </summary>
    Private Shared Function Appears(file As String) As Boolean
        For i As Integer = 1 To 50
            If System.IO.File.Exists(file) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub StartsWithRibbonButtonsImagesAndStartLine()
        ' Holds only what the host wrote while it was being built in the constructor.
        Dim shown As String = _output.ToString()

        For Each id As String In {"InsertWestCaseTimelineChart", "InsertTimelineChartIntoCurrentSlide", "LaunchWestCaseTimeline", "VisitProductPage"}
            Assert.Matches("button " & id & " '[^']+' image 32x32", shown)
        Next
        ' EndsWith checks that the completion line is the last startup output, after all buttons.
        Assert.EndsWith("Initialization Complete" & Environment.NewLine, shown)
    End Sub

    <Fact>
    Public Sub InsertsPlaylistOrChosenChartOnNewSlidesAfterCurrent()
        Dim file As String = CaseFile()
        _host.Execute("new")

        ' The first answer fills the file dialog; InsertChart(-1) then picks the entire
        ' presentation in the chart dialog.
        Answering(Sub() _host.Execute("click InsertWestCaseTimelineChart"), ChooseFile(file), InsertChart(-1))

        ' A new presentation has one slide; the playlist adds slides 2 and 3 for the two flagged
        ' entries.
        Assert.Equal(3, Pres.Slides.Count)
        For Each expected In {New With {.Slide = 2, .Id = "1", .Name = "Arrival"}, New With {.Slide = 3, .Id = "3", .Name = "Verdict"}}
            Dim title As Shape = Pres.Slides(expected.Slide).Shapes.Title
            ' Shape 1 is the slide's title, so the chart is shape 2.
            Dim chart As Shape = Pres.Slides(expected.Slide).Shapes(2)
            Assert.Equal(expected.Name, title.TextFrame.TextRange.Text)
            Assert.False(title.Visible)
            Assert.Equal(expected.Id, chart.Tags.Item("CHARTID"))
            Assert.Equal(file, chart.Tags.Item("FILENAME"))
            Assert.Equal("PLAYLIST", chart.Tags.Item("DRAWOBJECT"))
            Assert.Equal(960.0F, chart.Width)
            Assert.StartsWith("chart " & expected.Id & " BOOKMARK of '" & file & "'", chart.OLEFormat.Object.ToString())
        Next

        ' With slide 1 current, the chosen chart goes onto a new slide 2, just after it, ahead of
        ' the slides made earlier.
        _host.Execute("slide 1")
        Answering(Sub() _host.Execute("click InsertWestCaseTimelineChart"), ChooseFile(file), InsertChart(1))

        Assert.Equal("Hearing", Pres.Slides(2).Shapes.Title.TextFrame.TextRange.Text)
        Assert.Equal("BOOKMARK", Pres.Slides(2).Shapes(2).Tags.Item("DRAWOBJECT"))
    End Sub

    <Fact>
    Public Sub InsertsChosenChartIntoCurrentSlide()
        Dim file As String = CaseFile()
        ' Starts True, so the later assert shows that the dialog really reported the playlist
        ' choice as disabled.
        Dim playListEnabled As Boolean = True
        _host.Execute("new")
        ' A blank layout has no title, so the inserted chart is Shapes(1) and no new slide is
        ' made.
        Pres.Slides.Add(2, PpSlideLayout.ppLayoutBlank)
        _host.Execute("slide 2")

        Answering(Sub() _host.Execute("click InsertTimelineChartIntoCurrentSlide"), ChooseFile(file),
                  Sub(form)
                      ' Read before InsertChart clicks Insert and the form closes.
                      playListEnabled = AllControls(form).First(Function(c) c.Text = "Entire Presentation").Enabled
                      InsertChart(1)(form)
                  End Sub)

        Assert.False(playListEnabled)
        Assert.Equal(2, Pres.Slides.Count)
        Assert.Equal(0, Pres.Slides(1).Shapes.Count)
        Dim chart As Shape = Pres.Slides(2).Shapes(1)
        Assert.Equal("2", chart.Tags.Item("CHARTID"))
        Assert.Equal("BOOKMARK", chart.Tags.Item("DRAWOBJECT"))
        Assert.Equal("Glow", chart.Tags.Item("FOCUSEFFECT"))
        Assert.Equal("Adjust the player width and height from the right hand side", chart.Tags.Item("STEPMODE"))
        Assert.Contains("focus 'Glow' step 'Adjust the player", chart.OLEFormat.Object.ToString())
    End Sub

    <Fact>
    Public Sub SaveKeepsChartStateInTagsAndGrowsOnlyCharts()
        _host.Execute("new")
        Dim chart As Shape = AddChart(Pres.Slides(1), CaseFile(), 1)
        ' A second control beside the chart shows that saving changes only the timeline charts.
        Dim other As Shape = Pres.Slides(1).Shapes.AddOLEObject(0, 0, 100, 100, "Tests.OtherControl")
        chart.OLEFormat.Object.SetFocusEffect("Zoom")
        chart.OLEFormat.Object.SetStepMode("Click")

        ' Saving copies the live chart's focus effect and step mode into its tags and changes the
        ' chart's height.
        _host.Execute("save " & Path.Combine(_folder, "talk.xml"))

        Assert.Equal("Zoom", chart.Tags.Item("FOCUSEFFECT"))
        Assert.Equal("Click", chart.Tags.Item("STEPMODE"))
        Assert.Equal(500.07F, chart.Height)
        Assert.Equal(100.0F, other.Height)
    End Sub

    <Fact>
    Public Sub OpenReconnectsEachChartToItsFile()
        Dim file As String = CaseFile()
        _host.Execute("new")
        ' The effect is set only on the live object, so it must survive as a tag across save and
        ' open, and be saved again from the reopened chart.
        AddChart(Pres.Slides(1), file, 2).OLEFormat.Object.SetFocusEffect("Glow")
        AddChart(Pres.Slides(1), file, 3, "BOOKMARK")

        Dim charts As List(Of Object) = Reopen()

        ' After opening, the chart is neither broken nor missing, keeps its saved effect and is
        ' still closed.
        Assert.Equal("chart 2 PLAYLIST of '" & file & "' focus 'Glow' step '' broken False missing False static image 0 parent 0 focus window 0 closed", charts(0).ToString())
        Assert.StartsWith("chart 3 BOOKMARK of '" & file & "'", charts(1).ToString())
        Assert.Equal(500.0F, Pres.Slides(1).Shapes(1).Height)
        _host.Execute("save " & Path.Combine(_folder, "again.xml"))
        Assert.Equal("Glow", Pres.Slides(1).Shapes(1).Tags.Item("FOCUSEFFECT"))
    End Sub

    <Fact>
    Public Sub OpenFindsMovedFileBesidePresentationOrAsTlmz()
        ' The charts' tags name a folder that does not exist, so opening must find case.tlm beside
        ' the saved presentation and other.tlm as other.tlmz.
        CaseFile()
        Timeline("other.tlmz", "TLM 400", "5" & vbTab & "Appeal" & vbTab & "1")
        _host.Execute("new")
        AddChart(Pres.Slides(1), "C:\Cases\case.tlm", 1)
        AddChart(Pres.Slides(1), "C:\Cases\other.tlm", 5)

        Dim charts As List(Of Object) = Reopen()

        Assert.Contains("of '" & _folder & "\case.tlm' focus '' step '' broken False missing False", charts(0).ToString())
        Assert.Contains("of '" & _folder & "\other.tlmz' focus '' step '' broken False missing False", charts(1).ToString())
    End Sub

    <Fact>
    Public Sub OpenMarksBrokenAndMissingChartsAndReportsEachFailureOnce()
        Dim file As String = CaseFile()
        ' A 500 header marks a newer file, which gives its own message.
        Dim newer As String = Timeline("newer.tlm", "TLM 500", "1" & vbTab & "Arrival" & vbTab & "1")
        Dim messages As New List(Of String)
        _host.Execute("new")
        ' Id 9 is not in case.tlm, so this chart is broken although its file exists.
        AddChart(Pres.Slides(1), file, 9)
        ' The two charts of one lost file share a single line in the report, numbered 2.
        AddChart(Pres.Slides(1), "C:\Gone\lost.tlm", 1)
        AddChart(Pres.Slides(1), "C:\Gone\lost.tlm", 2)
        AddChart(Pres.Slides(1), newer, 1)

        ' Two answers: first the newer-version message, then the numbered failure list.
        Dim charts As List(Of Object) = Reopen(ReadMessage(messages), ReadMessage(messages))

        Assert.Contains("newer version", messages(0))
        Assert.Equal("1. Chart Chart9 from File " & file & " File not found." & vbCrLf & vbCrLf &
                     "2. Unable to open presentation" & vbCrLf & "'C:\Gone\lost.tlm'" & vbCrLf & vbCrLf, messages(1).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
        Assert.Contains("broken True missing False", charts(0).ToString())
        ' The missing chart's file name is shown with the .tlmz ending.
        Assert.Contains("lost.tlmz' focus '' step '' broken False missing True", charts(1).ToString())
        Assert.Contains("broken False missing True", charts(2).ToString())
        Assert.Contains("broken True missing False", charts(3).ToString())
    End Sub

    <Fact>
    Public Sub SlideShowOpensChartsOfShownSlideAndClosesThemAtEnd()
        Dim file As String = CaseFile()
        _host.Execute("new")
        Dim shown As Object = AddChart(Pres.Slides(1), file, 1).OLEFormat.Object
        Dim broken As Object = AddChart(Pres.Slides.Add(2, PpSlideLayout.ppLayoutBlank), file, 3).OLEFormat.Object
        broken.SetBroken(True)
        ' Taken before the show starts, as the handle the open chart should report.
        Dim hWnd As Integer = GetForegroundWindow()

        _host.Execute("show")
        ' Only the shown slide's chart opens, at its Arrival bookmark, with the foreground window
        ' as parent.
        Assert.Contains("static image 0 parent " & hWnd & " focus window 0 open 'Arrival'", shown.ToString())
        _host.Execute("next")
        ' On the next slide the broken chart stays closed, with only its focus window set.
        Assert.Contains("static image 0 parent 0 focus window " & hWnd & " closed", broken.ToString())
        _host.Execute("end")

        ' Ending the show closes the open chart and sets a static image on both charts, the broken
        ' one included.
        Assert.Contains("static image 1 parent " & hWnd & " focus window 0 closed", shown.ToString())
        Assert.Contains("static image 1", broken.ToString())
    End Sub

    <Fact>
    Public Sub LaunchStartsTimelineFromInstallFolder()
        Dim marker As String = Path.Combine(_folder, "started")
        Script(Path.Combine(_folder, "Timeline.exe"), marker)
        ' The registry written here lies under Root, as set in the shared constructor; the launch
        ' button reads the install folder from this value.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Minerex Calleria\West Case Timeline")
            key.SetValue("TARGETDIR", _folder)
        End Using

        _host.Execute("click LaunchWestCaseTimeline")

        Assert.True(Appears(marker))
    End Sub

    <Fact>
    Public Sub VisitOpensProductPage()
        ' Mono does not hand an address to a browser (mono/mono#19836), but it runs a program found
        ' on PATH under the address's name: that is the browser here.
        Dim marker As String = Path.Combine(_folder, "visited")
        ' The script's path is built from the parts of the product address, so running the address
        ' runs the script.
        Script(Path.Combine(_folder, "http:", "www.dralerio.com", "index.php"), marker)
        ' The test folder goes first on PATH, with the colon separator of Unix paths.
        Environment.SetEnvironmentVariable("PATH", _folder & ":" & Environment.GetEnvironmentVariable("PATH"))

        _host.Execute("click VisitProductPage")

        Assert.True(Appears(marker))
    End Sub

    <Fact>
    Public Sub ReportsErrorsOfStartupAndRegistration()
        Dim messages As New List(Of String)
        ' Quitting the application first makes both startup completion and registration fail.
        _host.Application.Quit()

        Answering(Sub() _host.Addin.StartupComplete(), ReadMessage(messages))
        Answering(Sub() _host.Execute("register"), ReadMessage(messages))

        ' Each failure shows exactly one message, in this order and with this text.
        Assert.Equal({"ERRROR OnStartupComplete", "ERRROR Register"}, messages)
    End Sub

    <Fact>
    Public Sub InsertRefusesMissingPresentationAndUnusableFiles()
        Dim messages As New List(Of String)
        ' Before "new" there is no active presentation, so the first message refuses the insert.
        Answering(Sub() _host.Execute("click InsertWestCaseTimelineChart"), ReadMessage(messages))
        _host.Execute("new")

        ' Four unusable files: no header, an older 353 header, a newer 401 header, and a valid 400
        ' header with no entries.
        For Each lines As String() In {({"no timeline"}), ({"TLM 353", "1" & vbTab & "Arrival" & vbTab & "1"}), ({"TLM 401"}), ({"TLM 400"})}
            Dim file As String = Timeline("try.tlm", lines)
            Answering(Sub() _host.Execute("click InsertWestCaseTimelineChart"), ChooseFile(file), ReadMessage(messages))
        Next

        Assert.Equal("There is no active presentation.", messages(0))
        Assert.Equal("Invalid timeline file. ", messages(1))
        Assert.Equal("File error: specified file is an invalid or older timeline file.", messages(2))
        Assert.Contains("newer version", messages(3))
        Assert.Equal("No timelines found. Please use Insert > Action Setting to insert a timeline.", messages(4))
        ' None of the refused inserts added a slide to the new presentation.
        Assert.Equal(1, Pres.Slides.Count)
    End Sub
End Class
