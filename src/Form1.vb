''' <summary>
''' Restores the window's saved placement when the form loads and saves it again when the form
''' closes.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        loadWinPos(Me)
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        saveWinPos(Me)
    End Sub
End Class
