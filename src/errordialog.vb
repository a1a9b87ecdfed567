''' <summary>
''' Error dialog that closes with an OK result when OK is pressed, and whose link copies every entry
''' of the log list to the clipboard.
''' </summary>
Public Class errordialog

    ''' <summary>
    ''' Setting DialogResult before closing lets a ShowDialog caller see OK.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub errordialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Each log item must be a String, or the Cast fails.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The log's lines, one per line.
        Clipboard.SetText(String.Join(vbCrLf, log.Items.Cast(Of String)()))
    End Sub

   
End Class
