Imports System.Reflection

''' <summary>
''' A Form holding one ExCB, shown so that every handle exists, and disposed after each test.
''' </summary>
Public MustInherit Class Host
    Implements IDisposable

    Protected ReadOnly Frm As New Form
    Protected ReadOnly CB As New Global.ExCB.ExCB

    Protected Sub New()
        Frm.Controls.Add(CB)
        Frm.Show()
    End Sub

    ''' <summary>
    ''' Raises one of a control's events through its own protected On... method, as a user's
    ''' action does.
    ''' </summary>
    Friend Shared Sub Raise(ByVal Ctrl As Object, ByVal OnEvent As String, ByVal e As EventArgs)
        Ctrl.GetType().GetMethod(OnEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctrl, {e})
    End Sub

    Protected Sub Press(Optional ByVal Button As MouseButtons = MouseButtons.Left)
        Raise(CB.Button1, "OnMouseDown", New MouseEventArgs(Button, 1, 0, 0, 0))
    End Sub

    Protected Sub AddRows(ByVal ParamArray Rows()() As Object)
        For Each Row As Object() In Rows
            CB.AddRow(Row)
        Next
    End Sub

    ''' <summary>
    ''' The listed rows' texts in one column, top to bottom.
    ''' </summary>
    Protected Function Listed(ByVal Col As Integer) As String()
        Return CB.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(Col).Text).ToArray
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Frm.Dispose()
    End Sub

End Class
