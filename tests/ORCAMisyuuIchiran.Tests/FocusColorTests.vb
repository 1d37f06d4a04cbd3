''' <summary>
''' RalroNor（LanmeRen）とWakoTextBoxEx：フォーカスのある間だけ OnBackColor
''' </summary>
Public Class FocusColorTests

    ''' <summary>
    ''' Each box's background is compared after every focus move, so each step checks both the box
    ''' that gains focus and the box that loses it.
    ''' </summary>
    <Fact>
    Public Sub Focus_shows_OnBackColor_only_while_focused()
        Dim cmbTest As New LanmeRen.RalroNor With {.TabIndex = 1, .OutBackColor = Color.White, .OnBackColor = Color.LemonChiffon}
        Dim txtTest As New WakoTextBoxEx.WakoTextBoxEx With {.TabIndex = 2, .OutBackColor = Color.White, .OnBackColor = Color.LemonChiffon, .Top = 40}
        ' The button takes TabIndex 0, so the form's first tab stop is the button and neither box
        ' starts out focused.
        Dim btnOther As New Button With {.Top = 80, .TabIndex = 0}
        Using frm As New Form
            frm.Controls.AddRange(New Control() {cmbTest, txtTest, btnOther})
            frm.Show()
            ' OutBackColor の後に OnBackColor を設定しても、フォーカスのない箱は OutBackColor のまま
            Assert.Equal(Color.White, cmbTest.BackColor)
            Assert.Equal(Color.White, txtTest.BackColor)

            cmbTest.Focus()
            ' DoEvents lets the queued focus messages run before BackColor is read; without it the
            ' Enter and Leave handling may not have happened yet.
            Application.DoEvents()
            Assert.Equal(Color.LemonChiffon, cmbTest.BackColor)
            txtTest.Focus()
            Application.DoEvents()
            ' Moving focus away must put the combo back to OutBackColor, not only colour the box
            ' that now has focus.
            Assert.Equal(Color.White, cmbTest.BackColor)
            Assert.Equal(Color.LemonChiffon, txtTest.BackColor)
            btnOther.Focus()
            Application.DoEvents()
            Assert.Equal(Color.White, txtTest.BackColor)

            ' The button still has focus here, so changing OnBackColor must not repaint the
            ' unfocused combo.
            cmbTest.OnBackColor = Color.Pink
            Assert.Equal(Color.White, cmbTest.BackColor)
        End Using
    End Sub

End Class
