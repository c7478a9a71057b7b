Partial Friend Class CancelDialog
	Inherits System.Windows.Forms.Form

	Friend Sub New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		' Clicking does nothing unless a background worker exists and is still running.
		If Not SplitExecute.bw Is Nothing AndAlso SplitExecute.bw.IsBusy Then
			SplitExecute.splitCancelled = True
			SplitExecute.bw.CancelAsync()
		End If
	End Sub

End Class
