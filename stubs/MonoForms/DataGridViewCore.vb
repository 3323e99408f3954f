' Platform stand-in (Mono): the base of the program's DataGridView (stubs/Platform/DataGridView.vb),
' for what Windows' grid does and Mono 6.8's does not:
' - IsCurrentCellDirty is true while the current cell's editing control holds a value the user
'   changed (Mono's is never set);
' - a typed text that does not parse into the cell's type is handed to CellValidating, as Windows
'   validates the formatted value before it parses it (Mono parses first and only raises DataError);
' - CellValidated comes once the cell holds the new value (Mono raises it before it stores it);
' - a right click leaves the selection and the current cell alone, raises CellContextMenuStripNeeded
'   for the cell or row header under the mouse and shows the menu the handler hands back (Mono
'   selects on any button and never raises the event);
' - Select(), and so a click on a cell, focuses the grid when it does not hold the focus (Mono only
'   makes it the form's active control, and focuses that only while the form holds the focus: once a
'   message has hidden the grid's tab with its editor focused, no control of the form did).
Imports System.Reflection

Public Class DataGridViewCore
    Inherits System.Windows.Forms.DataGridView

    Public Shadows ReadOnly Property IsCurrentCellDirty As Boolean
        Get
            Dim editing = TryCast(EditingControl, IDataGridViewEditingControl)
            Return MyBase.IsCurrentCellDirty OrElse (editing IsNot Nothing AndAlso editing.EditingControlValueChanged)
        End Get
    End Property

    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
        If e.Context = DataGridViewDataErrorContexts.Commit AndAlso IsCurrentCellInEditMode Then
            Dim validating = CType(Activator.CreateInstance(GetType(DataGridViewCellValidatingEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
                                                            New Object() {e.ColumnIndex, e.RowIndex, CurrentCell.EditedFormattedValue}, Nothing), DataGridViewCellValidatingEventArgs)
            OnCellValidating(validating)
            If validating.Cancel Then Return
        End If
        MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
    End Sub

    Protected Overrides Sub OnCellValidated(ByVal e As DataGridViewCellEventArgs)
        If IsCurrentCellInEditMode Then CurrentCell.Value = CurrentCell.ParseFormattedValue(CurrentCell.EditedFormattedValue, CurrentCell.InheritedStyle, Nothing, Nothing)
        MyBase.OnCellValidated(e)
    End Sub

    Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
        MyBase.Select(directed, forward)
        If Not ContainsFocus Then Focus()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Right Then MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Right Then Return
        Dim hit = HitTest(e.X, e.Y)
        If hit.Type <> DataGridViewHitTestType.Cell AndAlso hit.Type <> DataGridViewHitTestType.RowHeader Then Return
        Dim needed As New DataGridViewCellContextMenuStripNeededEventArgs(If(hit.Type = DataGridViewHitTestType.RowHeader, -1, hit.ColumnIndex), hit.RowIndex)
        OnCellContextMenuStripNeeded(needed)
        If needed.ContextMenuStrip IsNot Nothing Then needed.ContextMenuStrip.Show(Me, e.Location)
    End Sub
End Class
