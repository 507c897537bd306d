''' <summary>
''' Modal dialog that chooses between a flag chart and a bar chart. ShowForm shows it modally and
''' returns the Ok or Cancel that the button handlers store before hiding it. ShowFlagChart is then
''' read to learn which radio button was checked.
''' </summary>
Friend Class SelectChartDlg
	Inherits System.Windows.Forms.Form
	Private m_ReturnVal As MsgBoxResult

	Private m_LoadFlagChart As Boolean

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	Public Function ShowForm() As MsgBoxResult
		Me.ShowDialog()
		' Closing the form without a button returns the value left from an earlier use.
		ShowForm = m_ReturnVal
	End Function
	
    Public Function ShowFlagChart() As Boolean
		ShowFlagChart = m_LoadFlagChart
    End Function
	
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		m_ReturnVal = MsgBoxResult.Cancel
		Me.Hide()
	End Sub
	
	Private Sub SelectChartDlg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        rdoFlagChart.Checked = True
        rdoBarChart.Checked = False

		' Flag chart is the default, so after Cancel ShowFlagChart still reports True.
		m_LoadFlagChart = True
	End Sub
	
	Private Sub InsertButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsertButton.Click
		m_ReturnVal = MsgBoxResult.Ok
		' True means the flag chart was chosen.
		m_LoadFlagChart = rdoFlagChart.Checked
		Me.Hide()
	End Sub
End Class
