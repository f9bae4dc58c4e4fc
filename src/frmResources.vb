''' <summary>
''' Holds resources for SybeRaManager. Its list, lstSorter, keeps the values it is given sorted,
''' so equal values stand next to each other.
''' </summary>
Friend Class frmResources
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstSorter As New System.Windows.Forms.ListBox With {.Sorted = True}

    Public Sub New()
        Me.Controls.Add(lstSorter)
    End Sub
End Class
