Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient

Public Class ToGuests
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    Friend WithEvents conTheGuests As System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Reads each state once and maps the result table "Table" to the Guests table of DsState1 that
    ''' dvState wraps.
    ''' </summary>
    Friend WithEvents daState As System.Data.SqlClient.SqlDataAdapter
    Friend WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    Friend WithEvents DsState1 As Ch3_CBO_and_Grid_with_Data_Tier.dsState
    ''' <summary>
    ''' A view over DsState1.Guests sorted on State; getState returns it, so rows added by any later
    ''' fill show up in it too.
    ''' </summary>
    Friend WithEvents dvState As System.Data.DataView
    Friend WithEvents DsGuest1 As Ch3_CBO_and_Grid_with_Data_Tier.dsGuest
    ''' <summary>
    ''' Reads one state's guests into DsGuest1 and writes grid edits back. The insert and update
    ''' commands end with a SELECT by the new Phone, which refreshes the saved row with the values
    ''' the server holds.
    ''' </summary>
    Friend WithEvents daGuest As System.Data.SqlClient.SqlDataAdapter
    Friend WithEvents SqlSelectCommand2 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Update and delete match every original column value, so a row changed elsewhere since the
    ''' fill affects no rows and raises a concurrency exception.
    ''' </summary>
    Friend WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    Friend WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim configurationAppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.conTheGuests = New System.Data.SqlClient.SqlConnection
        Me.daState = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.DsState1 = New Ch3_CBO_and_Grid_with_Data_Tier.dsState
        Me.dvState = New System.Data.DataView
        Me.daGuest = New System.Data.SqlClient.SqlDataAdapter
        Me.SqlSelectCommand2 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.DsGuest1 = New Ch3_CBO_and_Grid_with_Data_Tier.dsGuest
        CType(Me.DsState1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsGuest1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'conTheGuests
        '
        Me.conTheGuests.ConnectionString = CType(configurationAppSettings.GetValue("conTheGuests.ConnectionString", GetType(System.String)), String)
        '
        'daState
        '
        Me.daState.SelectCommand = Me.SqlSelectCommand1
        Me.daState.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Guests", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("State", "State")})})
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT DISTINCT State FROM Guests"
        Me.SqlSelectCommand1.Connection = Me.conTheGuests
        '
        'DsState1
        '
        Me.DsState1.DataSetName = "dsState"
        Me.DsState1.Locale = New System.Globalization.CultureInfo("en-US")
        '
        'dvState
        '
        Me.dvState.Sort = "State"
        Me.dvState.Table = Me.DsState1.Guests
        '
        'daGuest
        '
        Me.daGuest.DeleteCommand = Me.SqlDeleteCommand1
        Me.daGuest.InsertCommand = Me.SqlInsertCommand1
        Me.daGuest.SelectCommand = Me.SqlSelectCommand2
        Me.daGuest.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Guests", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("Last Name", "Last Name"), New System.Data.Common.DataColumnMapping("First Name", "First Name"), New System.Data.Common.DataColumnMapping("Street", "Street"), New System.Data.Common.DataColumnMapping("City", "City"), New System.Data.Common.DataColumnMapping("State", "State"), New System.Data.Common.DataColumnMapping("Zip", "Zip"), New System.Data.Common.DataColumnMapping("Phone", "Phone"), New System.Data.Common.DataColumnMapping("email", "email"), New System.Data.Common.DataColumnMapping("Last Visit Date", "Last Visit Date"), New System.Data.Common.DataColumnMapping("Room", "Room")})})
        Me.daGuest.UpdateCommand = Me.SqlUpdateCommand1
        '
        'SqlSelectCommand2
        '
        Me.SqlSelectCommand2.CommandText = "SELECT [Last Name], [First Name], Street, City, State, Zip, Phone, email, [Last Vi" & _
        "sit Date], Room FROM Guests WHERE (State = @State)"
        Me.SqlSelectCommand2.Connection = Me.conTheGuests
        Me.SqlSelectCommand2.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.VarChar, 2, "State"))
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Guests([Last Name], [First Name], Street, City, State, Zip, Phone, ema" & _
        "il, [Last Visit Date], Room) VALUES (@Param1, @Param2, @Street, @City, @State, @Z" & _
        "ip, @Phone, @email, @Param3, @Room); SELECT [Last Name], [First Name], Street, C" & _
        "ity, State, Zip, Phone, email, [Last Visit Date], Room FROM Guests WHERE (Phone =" & _
        " @Phone)"
        Me.SqlInsertCommand1.Connection = Me.conTheGuests
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param1", System.Data.SqlDbType.VarChar, 15, "Last Name"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param2", System.Data.SqlDbType.VarChar, 25, "First Name"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Street", System.Data.SqlDbType.VarChar, 50, "Street"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.VarChar, 25, "City"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.VarChar, 2, "State"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.VarChar, 10, "Zip"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.VarChar, 12, "Phone"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@email", System.Data.SqlDbType.VarChar, 30, "email"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param3", System.Data.SqlDbType.VarChar, 50, "Last Visit Date"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Room", System.Data.SqlDbType.VarChar, 50, "Room"))
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Guests SET [Last Name] = @Param4, [First Name] = @Param5, Street = @Street" & _
        ", City = @City, State = @State, Zip = @Zip, Phone = @Phone, email = @email, [Last" & _
        " Visit Date] = @Param6, Room = @Room WHERE (Phone = @Original_Phone) AND (City =" & _
        " @Original_City OR @Original_City IS NULL AND City IS NULL) AND ([First Name] = " & _
        "@Original_First_Name OR @Original_First_Name IS NULL AND [First Name] IS NULL) A" & _
        "ND ([Last Name] = @Original_Last_Name OR @Original_Last_Name IS NULL AND [Last N" & _
        "ame] IS NULL) AND ([Last Visit Date] = @Original_Last_Visit_Date OR @Original_La" & _
        "st_Visit_Date IS NULL AND [Last Visit Date] IS NULL) AND (Room = @Original_Room " & _
        "OR @Original_Room IS NULL AND Room IS NULL) AND (State = @Original_State OR @Ori" & _
        "ginal_State IS NULL AND State IS NULL) AND (Street = @Original_Street OR @Origin" & _
        "al_Street IS NULL AND Street IS NULL) AND (Zip = @Original_Zip OR @Original_Zip " & _
        "IS NULL AND Zip IS NULL) AND (email = @Original_email OR @Original_email IS NULL" & _
        " AND email IS NULL); SELECT [Last Name], [First Name], Street, City, State, Zip," & _
        " Phone, email, [Last Visit Date], Room FROM Guests WHERE (Phone = @Phone)"
        Me.SqlUpdateCommand1.Connection = Me.conTheGuests
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param4", System.Data.SqlDbType.VarChar, 15, "Last Name"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param5", System.Data.SqlDbType.VarChar, 25, "First Name"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Street", System.Data.SqlDbType.VarChar, 50, "Street"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.VarChar, 25, "City"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.VarChar, 2, "State"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.VarChar, 10, "Zip"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.VarChar, 12, "Phone"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@email", System.Data.SqlDbType.VarChar, 30, "email"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param6", System.Data.SqlDbType.VarChar, 50, "Last Visit Date"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Room", System.Data.SqlDbType.VarChar, 50, "Room"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.VarChar, 12, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_First_Name", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "First Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Name", System.Data.SqlDbType.VarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Visit_Date", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Visit Date", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Room", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Room", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.VarChar, 2, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Street", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Street", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.VarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_email", System.Data.SqlDbType.VarChar, 30, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "email", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Guests WHERE (Phone = @Original_Phone) AND (City = @Original_City OR @" & _
        "Original_City IS NULL AND City IS NULL) AND ([First Name] = @Original_First_Name" & _
        " OR @Original_First_Name IS NULL AND [First Name] IS NULL) AND ([Last Name] = @O" & _
        "riginal_Last_Name OR @Original_Last_Name IS NULL AND [Last Name] IS NULL) AND (" & _
        "[Last Visit Date] = @Original_Last_Visit_Date OR @Original_Last_Visit_Date IS NU" & _
        "LL AND [Last Visit Date] IS NULL) AND (Room = @Original_Room OR @Original_Room I" & _
        "S NULL AND Room IS NULL) AND (State = @Original_State OR @Original_State IS NULL " & _
        "AND State IS NULL) AND (Street = @Original_Street OR @Original_Street IS NULL AND" & _
        " Street IS NULL) AND (Zip = @Original_Zip OR @Original_Zip IS NULL AND Zip IS NUL" & _
        "L) AND (email = @Original_email OR @Original_email IS NULL AND email IS NULL)"
        Me.SqlDeleteCommand1.Connection = Me.conTheGuests
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.VarChar, 12, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_First_Name", System.Data.SqlDbType.VarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "First Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Name", System.Data.SqlDbType.VarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Visit_Date", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Visit Date", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Room", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Room", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.VarChar, 2, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Street", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Street", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.VarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_email", System.Data.SqlDbType.VarChar, 30, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "email", System.Data.DataRowVersion.Original, Nothing))
        '
        'DsGuest1
        '
        Me.DsGuest1.DataSetName = "dsGuest"
        Me.DsGuest1.Locale = New System.Globalization.CultureInfo("en-US")
        CType(Me.DsState1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsGuest1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' MyClass.New runs InitializeComponent first, so the commands exist before the container
        ' takes ownership and disposes this component with itself.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    Function GetDataSet(ByVal strState As String) As DataSet
        ' Clear first, because Fill adds to the rows already held, so guests of the previously
        ' chosen state would otherwise stay.
        DsGuest1.Clear()
        ' The parameter has size 2, so SqlClient sends at most two characters: "WAS" is sent as
        ' "WA".
        daGuest.SelectCommand.Parameters("@State").Value = strState
        daGuest.Fill(DsGuest1)
        ' Every call returns the same DsGuest1 instance, so the next call empties what an earlier
        ' caller holds.
        Return DsGuest1
    End Function
    Function getState() As DataView
        ' DsState1 is never cleared and its table has no key to merge on, so each call appends the
        ' states again; Form1 calls this once, at Load.
        daState.Fill(DsState1)
        Return dvState
    End Function
End Class
