Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the message boxes that the code under test shows on this thread, and keeps their texts;
''' another modal form is accepted (AcceptButton) when the answer is OK, else cancelled or closed,
''' and its title kept.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public ReadOnly Captions As New List(Of String)
    Private ReadOnly g_Answer As DialogResult
    Private WithEvents g_Timer As New Timer With {.Interval = 50}

    Public Sub New(Optional p_Answer As DialogResult = DialogResult.OK)
        g_Answer = p_Answer
        g_Timer.Start()
    End Sub

    Public ReadOnly Property All As String
        Get
            Return String.Join(" | ", Texts)
        End Get
    End Property

    Private Sub Answer(sender As Object, e As EventArgs) Handles g_Timer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Mono's message box is a form that keeps its text in msgbox_text.
            Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If oText IsNot Nothing AndAlso oForm.Visible AndAlso oForm.DialogResult = DialogResult.None Then
                Texts.Add(CStr(oText.GetValue(oForm)))
                Captions.Add(oForm.Text)
                oForm.DialogResult = g_Answer
            ElseIf oText Is Nothing AndAlso oForm.Modal AndAlso oForm.Visible AndAlso Not Texts.Contains(oForm.Text & "#" & oForm.GetHashCode()) Then
                Texts.Add(oForm.Text & "#" & oForm.GetHashCode())
                If g_Answer = DialogResult.OK AndAlso oForm.AcceptButton IsNot Nothing Then
                    oForm.AcceptButton.PerformClick()
                ElseIf oForm.CancelButton IsNot Nothing Then
                    oForm.CancelButton.PerformClick()
                Else
                    oForm.Close()
                End If
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        g_Timer.Dispose()
    End Sub
End Class
