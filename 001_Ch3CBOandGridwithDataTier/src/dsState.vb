Option Strict Off
Option Explicit On

'The typed dataset that ToGuests fills through daState: the table Guests with the
'column State, there before any fill so that dvState can sort on it.
Public Class dsState
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.Tables.Add("Guests").Columns.Add("State", GetType(System.String))
    End Sub

    Public ReadOnly Property Guests() As DataTable
        Get
            Return Me.Tables("Guests")
        End Get
    End Property
End Class
