Public Class debugForm

    ''' <summary>
    ''' Callable from any thread; newest message goes into row 0.
    ''' </summary>
    Public Sub addBuff(ByVal [text] As String)
        If (Me.InvokeRequired) Then
            Dim d As New addBuffDelegate(AddressOf addBuff)
            ' Queues the call to the form's own thread; the caller returns without waiting for the
            ' row to appear.
            Me.BeginInvoke(d, New Object() {[text]})
        Else
            ' ... any other thing to do inside the form, with this sentence everyone can update the text without thinking.

            Me.DataGridView1.Rows.Insert(0, TimeOfDay.ToLongTimeString() & " " & [text])
            Me.Refresh()
        End If
    End Sub
    Private Delegate Sub addBuffDelegate(ByVal [text] As String)


    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
