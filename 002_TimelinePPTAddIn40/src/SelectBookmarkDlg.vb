''' <summary>
''' Modal dialog that asks whether to insert a single bookmarked chart picked from a combo box or a
''' play list. ShowForm blocks in ShowDialog until the Insert or Cancel handler stores a result and
''' hides the form, then returns that result. ShowPlayList is read afterwards to learn which option
''' was chosen. The two radio buttons enable or disable the combo box as they change.
''' </summary>
Friend Class SelectBookmarkDlg
    Inherits System.Windows.Forms.Form

    Public m_ReturnVal As MsgBoxResult
    Private m_LoadPlayList As Boolean

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Function ShowForm() As MsgBoxResult
        Me.ShowDialog()
        ' If the form closes without either button, the value left from an earlier use is
        ' returned, or zero on first use.
        ShowForm = m_ReturnVal
    End Function
    Public Function ShowPlayList() As Boolean
        ShowPlayList = m_LoadPlayList
    End Function

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        m_ReturnVal = MsgBoxResult.Cancel
        Me.Hide()
    End Sub

    Private Sub SelectBookmarkDlg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.rdoSelectBookmark.Checked = True
        Me.rdoSelectPlayList.Checked = False

        ' Bookmark is checked here, yet the flag starts True, so ShowPlayList reports True after a
        ' Cancel.
        m_LoadPlayList = True
    End Sub

    Private Sub InsertButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsertButton.Click
        ' Empty text blocks insertion only in bookmark mode; in play list mode the combo box is
        ' disabled and its text is ignored.
        If cboBookmarkList.Text = "" And rdoSelectBookmark.Checked = True Then
            MsgBox("No Chart selected", MsgBoxStyle.OkOnly, "Insert Timeline")
            Exit Sub
        End If

        m_ReturnVal = MsgBoxResult.Ok
        m_LoadPlayList = rdoSelectPlayList.Checked
        Me.Hide()
    End Sub

    Private Sub rdoSelectPlayList_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoSelectPlayList.CheckedChanged
        cboBookmarkList.Enabled = False


    End Sub

    Private Sub rdoSelectBookmark_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoSelectBookmark.CheckedChanged
        cboBookmarkList.Enabled = True
    End Sub
   
End Class
