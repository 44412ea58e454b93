Imports System.Drawing

''' <summary>
''' T29: frm1 opens on frmBase, with its own text box and the base form's look.
''' </summary>
Public Class BaseFormTests
    <Fact>
    Public Sub Frm1OpensOnBaseForm()
        Using frm As New frm1
            frm.Show()
            Assert.IsAssignableFrom(Of frmBase)(frm)
            Assert.True(frm.Visible)
            Assert.Equal("frm1", frm.Text)
            Assert.Equal(0, frm.Controls.GetChildIndex(Ctl(Of TextBox)(frm, "TextBox1")))
            Assert.Equal(Color.Navy, frm.ForeColor)
            Assert.Equal(9.0F, frm.Font.SizeInPoints)
        End Using
    End Sub
End Class
