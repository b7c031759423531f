' Opens the demo program's Form2 as the program itself does and checks the three players in its
' control, calling the demo's own Calc_Actual_Age so the expected age matches whatever the date is
' when the test runs.
Imports System.Reflection

Public Class DemoTests

    ' The demo's own Form2, shown as the program shows it, holds the three players.
    <Fact>
    Public Sub Form2_Shows_Three_Players_As_Read_Players_Adds_Them()
        Dim f As New ExCB_Test.Form2
        f.Show()
        Try
            Dim cb As Global.ExCB.ExCB = f.Controls("Excb1")
            Assert.Equal(3, cb.Count)
            Assert.Equal(10, cb.Columns.Count)
            ' The first column is kept hidden with width 0.
            Assert.Equal(0, cb.Columns(0).Width)
            Host.Raise(cb.Button1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Equal("3", cb.Label1.Text)
            ' The age method is found by name in the demo assembly and called through reflection.
            Dim age As MethodInfo = GetType(ExCB_Test.Form2).Assembly.GetType("ExCB_Test.Module1").GetMethod("Calc_Actual_Age")
            Dim row As ListViewItem = cb.Items(0)
            Assert.Equal("Cristiano Ronaldo", row.SubItems(3).Text)
            Assert.Equal("05.Feb.1985", row.SubItems(6).Text)
            Assert.Equal(age.Invoke(Nothing, {New Date(1985, 2, 5)}).ToString, row.SubItems(7).Text)
            Assert.Equal("24.Jun.1987", cb.Items(1).SubItems(6).Text)
            Assert.Equal("Frank Ribéry", cb.Items(2).SubItems(3).Text)
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
