' Stand-in for the maker's FENDEVEXExpressions library, which is served nowhere: it fills an
' expression from a row and named values, and lets the user edit an expression, with only what
' SybeRa calls.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase

Namespace FENDEVEXExpressions

    Public Class FENDEVEXExpressionEvaluator

        ''' <summary>
        ''' Replaces each [FieldName] of the table with the row's value of that field, and each
        ''' $$NAME that is a key of the variables with its value. All other text stays as it is.
        ''' </summary>
        Public Function MakeLabel(table As ITable, row As IRow, expression As String, variables As Collection) As String
            Dim fields = table.Fields
            Return Regex.Replace(expression, "\[([^\[\]]+)\]|\$\$(\w+)",
                Function(found)
                    Dim name = found.Groups(2).Value
                    If name <> "" Then Return If(variables.Contains(name), Convert.ToString(variables(name)), found.Value)
                    For i = 0 To fields.FieldCount - 1
                        If String.Equals(fields.Field(i).Name, found.Groups(1).Value, StringComparison.OrdinalIgnoreCase) Then Return Convert.ToString(row.Value(i))
                    Next
                    Return found.Value
                End Function)
        End Function

        ''' <summary>
        ''' Shows a modal dialog with the table's fields, picked as [Name], the given $$ names with
        ''' their explanations, and a box that holds the expression. OK returns the box's text,
        ''' Cancel returns "".
        ''' </summary>
        Public Function EditExpression(table As ITable, expression As String, names As Collection, explanations As Collection) As String
            Using dialog As New Form With {.Text = "Expression", .Width = 420, .Height = 360, .FormBorderStyle = FormBorderStyle.FixedDialog}
                Dim lstItems As New ListBox With {.Name = "lstItems"}
                Dim lblExplanation As New Label With {.Name = "lblExplanation", .AutoSize = False}
                Dim txtExpression As New TextBox With {.Name = "txtExpression", .Multiline = True, .Text = expression}
                Dim cmdOK As New Button With {.Name = "cmdOK", .Text = "OK", .DialogResult = DialogResult.OK}
                Dim cmdCancel As New Button With {.Name = "cmdCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
                lstItems.SetBounds(10, 10, 390, 150)
                lblExplanation.SetBounds(10, 165, 390, 20)
                txtExpression.SetBounds(10, 190, 390, 90)
                cmdOK.SetBounds(240, 290, 75, 25)
                cmdCancel.SetBounds(325, 290, 75, 25)
                Dim fields = table.Fields
                For i = 0 To fields.FieldCount - 1
                    lstItems.Items.Add("[" & fields.Field(i).Name & "]")
                Next
                For Each name In names
                    lstItems.Items.Add(name)
                Next
                AddHandler lstItems.SelectedIndexChanged,
                    Sub() lblExplanation.Text = If(explanations.Contains(CStr(lstItems.SelectedItem)), CStr(explanations(CStr(lstItems.SelectedItem))), "")
                AddHandler lstItems.DoubleClick, Sub() txtExpression.SelectedText = CStr(lstItems.SelectedItem)
                dialog.Controls.AddRange({lstItems, lblExplanation, txtExpression, cmdOK, cmdCancel})
                dialog.AcceptButton = cmdOK
                dialog.CancelButton = cmdCancel
                Return If(dialog.ShowDialog() = DialogResult.OK, txtExpression.Text, "")
            End Using
        End Function

    End Class

End Namespace
