Imports System.Reflection

''' <summary>
''' The message box (OpenType 0), and Ctrl+C on the print error dialog.
''' </summary>
<TestFixture()>
Public Class MessageBoxTests
    ''' <summary>
    ''' OnKeyDown is protected, so it is invoked through reflection; the form's own key handling
    ''' then runs as if the key had been pressed, with no real keyboard input.
    ''' </summary>
    Private Sub PressKey(ByVal frm As Form, ByVal etKey As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(etKey)})
    End Sub

    <Test()>
    Public Sub YesNoBoxAnsweredNo()
        Dim arrTexts() As String = Nothing
        Dim strCaption As String = Nothing
        ' The handler runs while the box is open: it records the visible button texts and the
        ' caption, then answers No with the second button.
        Shop.OnDialog(Sub(frm)
                          arrTexts = {frm.cmdButton1, frm.cmdButton2, frm.cmdButton3}.Where(Function(b) b.Visible).Select(Function(b) b.Text).ToArray()
                          strCaption = frm.lblCaption.Text
                          frm.cmdButton2.PerformClick()
                      End Sub)
        Dim etResult As fusMessageBoxResult = DisplayMessage("Delete job", "", "Delete the pending job?", MessageBoxType.fusYesNo)
        Assert.AreEqual(fusMessageBoxResult.fusNo, etResult)
        ' A fusYesNo box shows just two buttons, Yes then No.
        Assert.AreEqual({msg_strYes, msg_strNo}, arrTexts)
        Assert.AreEqual("Delete job", strCaption)
    End Sub

    <Test()>
    Public Sub EscapeClosesTheBoxWith1000()
        Dim shown As Func(Of String) = Shop.OnDialog(Sub(frm) PressKey(frm, Keys.Escape))
        ' Escape gives 1000, which is compared as an integer.
        Assert.AreEqual(1000, CInt(DisplayMessage("Printer", "", "Cancel printing?", MessageBoxType.fusOKCancel)))
        ' shown() returns the message text that the box displayed.
        Assert.AreEqual("Cancel printing?", shown())
    End Sub

    <Test()>
    Public Sub PictureIsLoadedFromItsPath()
        Dim strPicture As String = Path.Combine(Path.GetTempPath(), "talvozo-picture.png")
        Using bmp As New Drawing.Bitmap(20, 10)
            bmp.Save(strPicture, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim szImage As Drawing.Size
        Dim szBox As Drawing.Size
        Shop.OnDialog(Sub(frm)
                          szImage = frm.picDisplay.Image.Size
                          szBox = frm.picDisplay.Size
                          frm.cmdButton1.PerformClick()
                      End Sub)
        Assert.AreEqual(fusMessageBoxResult.fusOK, DisplayMessage("Logo", strPicture, "With a picture", MessageBoxType.fusOKOnly))
        Assert.AreEqual(New Drawing.Size(20, 10), szImage)
        ' The picture box is 116 by 104 while the image is 20 by 10, so the box does not take the
        ' image's size.
        Assert.AreEqual(New Drawing.Size(116, 104), szBox)
    End Sub

    <Test()>
    Public Sub CtrlCCopiesTheErrorDialogText()
        Dim strClipboard As String = Nothing
        ' With OpenType 1 the form is the print error dialog, and the assert below shows that it
        ' reads the device name and the pending count from the parts of Tag split on ~.
        Using frm As New frmMessageBox With {.OpenType = 1, .Tag = "Kitchen~3~"}
            Shop.OnDialog(Sub(dlg)
                              PressKey(dlg, Keys.Control Or Keys.C)
                              ' The clipboard is read inside the handler, while the dialog is
                              ' still open.
                              strClipboard = Clipboard.GetText()
                              dlg.cmdButton1.PerformClick()
                          End Sub)
            frm.ShowDialog()
        End Using
        StringAssert.Contains("Message: Unable to Print with Kitchen" & vbNewLine & "Total job pending :3", strClipboard)
    End Sub
End Class
