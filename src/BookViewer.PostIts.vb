Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Partial Public Class BookViewer
    Inherits System.Windows.Window

#Region "PostIts on the page"
    ''' <summary>
    ''' Shows one note of the page in its slot: 1 to 4 on the page's left edge and 5 to 8 on its
    ''' right edge, at 5, 30, 55 and 80% of its height, centred where ActivateOfflineBook puts the
    ''' edit marker of the same slot. Adresi is stored with '*' in place of '&amp;'. The slot's play
    ''' image in cnvPlay, a third of the note's size, sits on the note and holds its link.
    ''' </summary>
    Private Sub PlacePostIt(Tipi As String, YerlesimYeri As String, Basligi As String, Resmi As String, Metni As String, Adresi As String)
        If IgnoreErrors Then On Error Resume Next
        Dim Slot As Integer = CInt(YerlesimYeri)
        Dim cnvPostIt As Controls.Canvas = FindName("cnvPostIt" & Slot)
        Dim imgPostIt As Image = FindName("imgPostIt" & Slot)
        Dim imgPostItContent As Image = FindName("imgPostItContent" & Slot)
        Dim textBlockPostIt As TextBlock = FindName("textBlockPostIt" & Slot)
        Dim lblPostIt As Label = FindName("lblPostIt" & Slot)
        Dim imgPlay As Image = FindName("imgPlay" & Slot)

        ' The note is 18% of the page height, as the editor's note.
        Dim size As Double = imgBook.Height * 0.18
        cnvPostIt.Width = size
        cnvPostIt.Height = size
        imgPostIt.Width = size
        imgPostIt.Height = size
        LayOutPostIt(Tipi, size, imgPostIt, lblPostIt, imgPostItContent, textBlockPostIt)

        lblPostIt.Content = Basligi
        textBlockPostIt.Text = Metni
        imgPostItContent.Source = New BitmapImage(New Uri(FolderPathOfBook & "EBA/" & Resmi))
        imgPlay.Tag = Adresi.Replace("*", "&")

        Dim Heights() As Double = {0.05, 0.3, 0.55, 0.8}
        Dim EdgeX As Double = imgBook.Margin.Left
        If Slot > 4 Then EdgeX += imgBook.Width
        cnvPostIt.Margin = New Thickness(EdgeX - size / 2, imgBook.Margin.Top + imgBook.Height * Heights((Slot - 1) Mod 4) - size / 2, 0, 0)
        cnvPostIt.Visibility = Visibility.Visible

        ' cnvPlay shares cnvBook's size, margin and transform, so the same coordinates centre it.
        imgPlay.Width = size / 3
        imgPlay.Height = size / 3
        imgPlay.Margin = New Thickness(cnvPostIt.Margin.Left + size / 3, cnvPostIt.Margin.Top + size / 3, 0, 0)
        imgPlay.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' A click on a placed note's play image opens its link in the browser window. cnvPlay lies
    ''' above the ink canvas and cnvManipulation, so the click reaches it in every mode.
    ''' </summary>
    Private Sub imgPlay_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles imgPlay1.MouseUp, imgPlay2.MouseUp, imgPlay3.MouseUp, imgPlay4.MouseUp,
                                                                                  imgPlay5.MouseUp, imgPlay6.MouseUp, imgPlay7.MouseUp, imgPlay8.MouseUp
        If IgnoreErrors Then On Error Resume Next
        OpenBrowser(sender.Tag.ToString)
    End Sub
#End Region

#Region "KeyPad"
    ''' <summary>
    ''' A digit is added to the typed page number, Eraser empties it, and Go opens that page and
    ''' closes the keypad.
    ''' </summary>
    Private Sub imageKey_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
        If IgnoreErrors Then On Error Resume Next
        Select Case sender.Tag.ToString
            Case "Eraser"
                lblPageNoOfKeypad.Content = ""
            Case "Go"
                ' ChangePage ignores a page outside the book.
                If lblPageNoOfKeypad.Content.ToString <> "" Then ChangePage(CInt(lblPageNoOfKeypad.Content))
                borderKeyPad.Visibility = Visibility.Collapsed
            Case Else
                lblPageNoOfKeypad.Content = lblPageNoOfKeypad.Content.ToString & sender.Tag.ToString
        End Select
    End Sub
#End Region

End Class
