Namespace SER
''' <summary>
''' Shows an error that the program caught and asks whether to send a report of it to the server.
''' </summary>
Public Class ErrReport
    Inherits System.Windows.Forms.Form
    Private ReadOnly failure As Exception

    Public Sub New(ByVal ex As Exception)
        Dim message As New Label
        Dim yes As New Button
        Dim no As New Button
        failure = ex
        message.SetBounds(10, 10, 380, 100)
        message.Text = ex.Message & vbCrLf & vbCrLf & "Do you want to send an error report?"
        yes.SetBounds(210, 120, 85, 28)
        yes.Text = "Yes"
        yes.DialogResult = DialogResult.Yes
        no.SetBounds(305, 120, 85, 28)
        no.Text = "No"
        no.DialogResult = DialogResult.No
        Controls.AddRange(New Control() {message, yes, no})
        ClientSize = New Size(400, 160)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Text = "Error"
    End Sub

    Public Function getResult() As DialogResult
        Return DialogResult
    End Function

    ''' <summary>
    ''' The report on one line: the exception's type, message and place. "not available" stands
    ''' where the failing engine and component go.
    ''' </summary>
    Public Function GetQuerry() As String
        Dim report As String = failure.GetType.FullName & ": " & failure.Message & " in " & Convert.ToString(failure.TargetSite) & "; engine and component: not available"
        Return report.Replace(vbCr, " ").Replace(vbLf, " ")
    End Function
End Class
End Namespace
