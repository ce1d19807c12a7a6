Option Strict Off
Option Explicit On

'The typed dataset that Gdata fills through daGuests: the table Guests with the
'ten columns that the adapter's table mapping names, all text.
Public Class dsGuests
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Dim tbl As DataTable = Me.Tables.Add("Guests")
        For Each col As String In New String() {"Last Name", "First Name", "Street", "City", "State", "Zip", "Phone", "email", "Last Visit Date", "Room"}
            tbl.Columns.Add(col, GetType(System.String))
        Next
    End Sub
End Class
