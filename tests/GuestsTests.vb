Imports Ch3_CBO_and_Grid_with_Data_Tier
Imports Ch3_Grid_V1

Public Class GuestsTests
    Implements IClassFixture(Of StandInFixture)

    Private ReadOnly db As StandInFixture

    'Each test starts from the same four guests in three states.
    Public Sub New(ByVal fixture As StandInFixture)
        ' The fixture is kept so the helper assertions can query the database directly through
        ' Exec, bypassing the classes under test.
        db = fixture
        ' xUnit builds a new instance for each test but shares one fixture database, so the table
        ' is emptied first to undo any saves an earlier test made.
        db.Exec("DELETE FROM Guests")
        For Each guest As String In New String() {"Smith WA 555-0001", "Jones OR 555-0002", "Brown WA 555-0003", "Green CA 555-0004"}
            ' "Smith WA 555-0001" splits into f(0)="Smith", f(1)="WA", f(2)="555-0002"-style
            ' phone; City is always 'Town'.
            Dim f() As String = guest.Split(" "c)
            db.Exec("INSERT INTO Guests ([Last Name], City, State, Phone) VALUES (@p0, 'Town', @p1, @p2)", f(0), f(1), f(2))
        Next
    End Sub

    ''' <summary>
    ''' The phones are sorted so assertions do not depend on the order the dataset was filled in;
    ''' tests use Phone to identify guests.
    ''' </summary>
    Private Shared Function Phones(ByVal ds As DataSet) As String()
        Dim list As New List(Of String)
        For Each row As DataRow In ds.Tables("Guests").Rows
            list.Add(CStr(row("Phone")))
        Next
        list.Sort()
        Return list.ToArray()
    End Function

    <Fact> Public Sub GetStateListsEachStateOnceSorted()
        Dim states As New List(Of String)
        For Each row As DataRowView In New ToGuests().getState()
            states.Add(CStr(row("State")))
        Next
        ' Four guests with WA twice should give three distinct states in order.
        Assert.Equal(New String() {"CA", "OR", "WA"}, states.ToArray())
    End Sub

    <Fact> Public Sub GetDataSetHoldsOnlyTheChosenState()
        Dim guests As New ToGuests
        Assert.Equal(New String() {"555-0001", "555-0003"}, Phones(guests.GetDataSet("WA")))
        Assert.Equal(New String() {"555-0002"}, Phones(guests.GetDataSet("OR")))
    End Sub

    <Fact> Public Sub GetDatasetHoldsEveryGuest()
        Assert.Equal(New String() {"555-0001", "555-0002", "555-0003", "555-0004"}, Phones(New Gdata().getDataset()))
    End Sub

    'Edits 555-0001, deletes 555-0003 and adds 555-0009 in a dataset that holds the first two.
    Private Sub AssertSaves(ByVal ds As DataSet, ByVal adapter As SqlDataAdapter)
        Dim t As DataTable = ds.Tables("Guests")
        ' Select(...)(0) fails if no row matches, so the dataset must hold both 555-0001 and
        ' 555-0003; both are WA guests, so the WA fill and the full fill qualify.
        t.Select("Phone = '555-0001'")(0)("City") = "Seattle"
        t.Select("Phone = '555-0003'")(0).Delete()
        ' The array is positional, relying on City fourth, State fifth and Phone seventh in the
        ' table's columns.
        t.Rows.Add(New Object() {"New", "Guest", Nothing, "Tacoma", "WA", Nothing, "555-0009"})
        adapter.Update(ds)
        Assert.Equal("Seattle", db.Exec("SELECT City FROM Guests WHERE Phone = '555-0001'"))
        Assert.Equal("Tacoma", db.Exec("SELECT City FROM Guests WHERE Phone = '555-0009'"))
        ' Assert.Equal compares boxed values here, so the count must come back as a Long to match
        ' 0L.
        Assert.Equal(0L, db.Exec("SELECT COUNT(*) FROM Guests WHERE Phone = '555-0003'"))
    End Sub

    <Fact> Public Sub DaGuestSavesEditsNewGuestsAndDeletions()
        Dim guests As New ToGuests
        AssertSaves(guests.GetDataSet("WA"), guests.daGuest)
    End Sub

    <Fact> Public Sub DaGuestsSavesEditsNewGuestsAndDeletions()
        Dim guests As New Gdata
        AssertSaves(guests.getDataset(), guests.daGuests)
    End Sub

    'A guest changed elsewhere since the fill: the save raises the concurrency exception and
    'the other change stays.
    Private Sub AssertConflict(ByVal ds As DataSet, ByVal adapter As SqlDataAdapter, ByVal elsewhere As String)
        ' Written directly after the fill, so the dataset's original City no longer matches the
        ' database.
        db.Exec("UPDATE Guests SET City = @p0 WHERE Phone = '555-0001'", elsewhere)
        ds.Tables("Guests").Select("Phone = '555-0001'")(0)("City") = "Seattle"
        Assert.Throws(Of DBConcurrencyException)(Sub() adapter.Update(ds))
        Assert.Equal(elsewhere, db.Exec("SELECT City FROM Guests WHERE Phone = '555-0001'"))
    End Sub

    <Fact> Public Sub AGuestChangedElsewhereIsNotOverwritten()
        Dim toGuests As New ToGuests
        AssertConflict(toGuests.GetDataSet("WA"), toGuests.daGuest, "Spokane")
        Dim gdata As New Gdata
        ' The Gdata fill happens after the first conflict, so its original City is "Spokane"
        ' before "Olympia" is written.
        AssertConflict(gdata.getDataset(), gdata.daGuests, "Olympia")
    End Sub

    <Fact> Public Sub ANewGuestWithATakenPhoneRaisesSqlException()
        Dim guests As New ToGuests
        Dim ds As DataSet = guests.GetDataSet("WA")
        ' 555-0002 belongs to the OR guest, absent from the WA dataset, so only the database can
        ' reject the duplicate.
        ds.Tables("Guests").Rows.Add(New Object() {"Twin", Nothing, Nothing, Nothing, "WA", Nothing, "555-0002"})
        Assert.Throws(Of SqlException)(Sub() guests.daGuest.Update(ds))
    End Sub
End Class
