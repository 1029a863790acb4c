' Shows and edits the block list of IP address strings kept in colBlock, with lstBlocks mirroring
' it on screen. Load copies colBlock into the list, add and remove update both together, and
' closing empties only the list so reopening shows no duplicates.
Imports System.Net

Public Class frmBlock
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Dim tempIP As New IPAddress(0)
        Dim tempString As String

        Do
            tempString = InputBox("Enter IP address:", "Add IP", "0.0.0.0")
            ' An empty result means Cancel was pressed, so the handler exits; input of only spaces
            ' asks again.
            If tempString = "" Then Exit Sub
        Loop Until (tempString.Trim <> "")
        tempString = tempString.Trim

        ' Text that fails parsing is still stored if the user confirms.
        If Not IPAddress.TryParse(tempString, tempIP) Then
            If MsgBox("This does not look like a valid IP address. Are you sure you want to add it?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Warning") = MsgBoxResult.Ok Then
                colBlock.Add(tempString)
                lstBlocks.Items.Add(tempString)
            End If
        Else
            colBlock.Add(tempString)
            lstBlocks.Items.Add(tempString)
        End If
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
        Dim i As Integer
        For i = 0 To lstBlocks.SelectedIndices.Count - 1
            ' Always index 0, because each removal shifts the remaining selections down while the
            ' loop count stays fixed.
            colBlock.Remove(CStr(lstBlocks.Items(lstBlocks.SelectedIndices(0))))
            lstBlocks.Items.RemoveAt(lstBlocks.SelectedIndices(0))
        Next
    End Sub

    Private Sub frmBlock_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        lstBlocks.Items.Clear()
    End Sub

    Private Sub frmBlock_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each block As String In colBlock
            lstBlocks.Items.Add(block)
        Next
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
