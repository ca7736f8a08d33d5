Imports System.Windows

Public Class MessageWindow
    Private Sub btnOKMsg_Click(sender As Object, e As RoutedEventArgs) Handles btnOKMsg.Click
        ' Closing returns control to the ShowDialog call in the browser window's Navigating
        ' handler.
        If IgnoreErrors = True Then On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Points WebBrowser1 of every open window named "BrowserWindow" at the explanation page, then
    ''' closes this dialog.
    ''' </summary>
    Private Sub btnEBAKODNedir_Click(sender As Object, e As RoutedEventArgs) Handles btnEBAKODNedir.Click
        If IgnoreErrors = True Then On Error Resume Next
        For Each win As Window In Application.Current.Windows
            If win.Name = "BrowserWindow" Then
                Dim brwWin As EbaBrowserWindow
                brwWin = win
                brwWin.WebBrowser1.Source = New Uri("http://smartpen.example/EBAKOD_Nedir/")
            End If
        Next
        Me.Close()
    End Sub

End Class
