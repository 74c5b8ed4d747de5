Imports System.Windows.Forms

''' <summary>
''' Answers the library's message boxes as a user would: while it lives, every message box that
''' opens on the creating thread is closed with its default button (Yes, or OK), and counted.
''' </summary>
Friend NotInheritable Class MessageBoxAnswerer
    Implements IDisposable

    Private ReadOnly objTimer As New Timer With {.Interval = 50}
    Private intAnswered As Integer

    Public Sub New()
        AddHandler objTimer.Tick, AddressOf PressDefaultButtons
        objTimer.Start()
    End Sub

    ''' <summary>The number of message boxes answered so far.</summary>
    Public ReadOnly Property Answered As Integer
        Get
            Return intAnswered
        End Get
    End Property

    Private Sub PressDefaultButtons(sender As Object, e As EventArgs)
        For Each objForm As Form In New ArrayList(Application.OpenForms)
            If objForm.Modal AndAlso objForm.AcceptButton IsNot Nothing Then
                intAnswered += 1
                objForm.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objTimer.Dispose()
    End Sub

End Class
