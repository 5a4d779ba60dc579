' Stands in for the maker's SSTMail library: the mail composer that frmTransfer.rbMailReport_ItemClick
' opens. Only what src/ uses: clsMail.ShowComposer. There is no mail server: Send writes the message as
' an .eml file to a pickup folder (environment variable SSTMAIL_PICKUP, by default "mail" beside the program).
Imports System.Drawing
Imports System.IO
Imports System.Net.Mail
Imports System.Windows.Forms

Namespace SSTMail
    ''' <summary>
    ''' ShowComposer opens a modal composer filled with the given address, subject, body and
    ''' attachment path, and Send turns the edited fields into a MailMessage whose sender is the
    ''' Windows user name without spaces at localhost, whose semicolons in the To box become commas
    ''' and whose To is left empty when the box is blank; it then hands the message to an SmtpClient
    ''' set to a pickup directory, closing the dialog only when that succeeds and otherwise showing
    ''' the error and staying open.
    ''' </summary>
    Public Class clsMail

        ' connection is the program's main database connection; the real library read its mail settings
        ' from it. The stand-in needs none of them and ignores it.
        Public Sub ShowComposer(connection As String, toAddress As String, subject As String, body As String, attachmentFile As String)
            Using frm As New frmComposer(toAddress, subject, body, attachmentFile)
                frm.ShowDialog()
            End Using
        End Sub

        Private Class frmComposer
            Inherits Form

            Private txtTo As New TextBox
            Private txtSubject As New TextBox
            Private txtBody As New TextBox
            Private lblAttachment As New Label
            Private btnSend As New Button
            Private btnCancel As New Button
            Private attachment As String

            Public Sub New(toAddress As String, subject As String, body As String, attachmentFile As String)
                attachment = If(attachmentFile, "")
                Text = "New Message"
                StartPosition = FormStartPosition.CenterScreen
                FormBorderStyle = FormBorderStyle.FixedDialog
                ShowInTaskbar = False
                MaximizeBox = False
                MinimizeBox = False
                ClientSize = New Size(480, 330)
                AddField(0, "To:", txtTo, "txtTo", toAddress)
                AddField(1, "Subject:", txtSubject, "txtSubject", subject)
                lblAttachment.Name = "lblAttachment"
                lblAttachment.Text = "Attachment: " & If(attachment = "", "(none)", attachment)
                lblAttachment.SetBounds(12, 72, 456, 20)
                txtBody.Name = "txtBody"
                txtBody.Multiline = True
                txtBody.ScrollBars = ScrollBars.Vertical
                txtBody.Text = body
                txtBody.SetBounds(12, 95, 456, 190)
                Controls.Add(lblAttachment)
                Controls.Add(txtBody)
                btnSend.Name = "btnSend"
                btnSend.Text = "Send"
                btnSend.SetBounds(312, 295, 75, 25)
                btnCancel.Name = "btnCancel"
                btnCancel.Text = "Cancel"
                btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.SetBounds(393, 295, 75, 25)
                Controls.Add(btnSend)
                Controls.Add(btnCancel)
                CancelButton = btnCancel
                AddHandler btnSend.Click, AddressOf btnSend_Click
            End Sub

            Private Sub AddField(row As Integer, caption As String, box As TextBox, name As String, value As String)
                Dim lbl As New Label
                lbl.Text = caption
                lbl.SetBounds(12, 15 + row * 28, 60, 20)
                box.Name = name
                box.Text = value
                box.SetBounds(75, 12 + row * 28, 393, 20)
                Controls.Add(lbl)
                Controls.Add(box)
            End Sub

            Private Sub btnSend_Click(sender As Object, e As EventArgs)
                Try
                    Dim folder As String = Environment.GetEnvironmentVariable("SSTMAIL_PICKUP")
                    If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mail")
                    Directory.CreateDirectory(folder)
                    Using msg As New MailMessage()
                        msg.From = New MailAddress(Environment.UserName.Replace(" ", "") & "@localhost")
                        If txtTo.Text.Trim <> "" Then msg.To.Add(txtTo.Text.Trim.Replace(";", ","))
                        msg.Subject = txtSubject.Text
                        msg.Body = txtBody.Text
                        If attachment <> "" Then msg.Attachments.Add(New Attachment(attachment))
                        Using smtp As New SmtpClient()
                            smtp.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                            smtp.PickupDirectoryLocation = folder
                            smtp.Send(msg)
                        End Using
                    End Using
                    DialogResult = DialogResult.OK
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Send Mail", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End Sub
        End Class
    End Class
End Namespace
