Option Strict On
Option Explicit On 

Imports System.Data.SqlClient
''' <summary>
''' Gdata wires one connection, adapter and typed dataset together in InitializeComponent, and
''' getDataset fills that dataset and hands it out.
''' </summary>
Public Class Gdata
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor, so the commands are built
        ' before the component joins the container.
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
        ' Owned components are released only on an explicit Dispose, not during finalization.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    Friend WithEvents SqlSelectCommand1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' After inserting, the command re-selects the row by Phone so the dataset row takes the stored
    ''' values.
    ''' </summary>
    Friend WithEvents SqlInsertCommand1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' SET uses current row values while WHERE uses Original ones; the trailing SELECT refreshes
    ''' the row by its new Phone.
    ''' </summary>
    Friend WithEvents SqlUpdateCommand1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Update and delete match every original column value, with two NULLs counting as equal, so a
    ''' row changed elsewhere since loading matches nothing and the adapter reports a concurrency
    ''' failure.
    ''' </summary>
    Friend WithEvents SqlDeleteCommand1 As System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' The connection string comes from the app settings key conGuests.ConnectionString, so
    ''' construction fails if that key is absent.
    ''' </summary>
    Friend WithEvents conGuests As System.Data.SqlClient.SqlConnection
    Friend WithEvents daGuests As System.Data.SqlClient.SqlDataAdapter
    Friend WithEvents dsGuests1 As Ch3_Grid_V1.dsGuests
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim configurationAppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.SqlSelectCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlInsertCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlUpdateCommand1 = New System.Data.SqlClient.SqlCommand
        Me.SqlDeleteCommand1 = New System.Data.SqlClient.SqlCommand
        Me.conGuests = New System.Data.SqlClient.SqlConnection
        Me.daGuests = New System.Data.SqlClient.SqlDataAdapter
        Me.dsGuests1 = New Ch3_Grid_V1.dsGuests
        CType(Me.dsGuests1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'SqlSelectCommand1
        '
        Me.SqlSelectCommand1.CommandText = "SELECT [Last Name], [First Name], Street, City, State, Zip, Phone, email, [Last " & _
        "Visit Date], Room FROM Guests"
        Me.SqlSelectCommand1.Connection = Me.conGuests
        '
        'SqlInsertCommand1
        '
        Me.SqlInsertCommand1.CommandText = "INSERT INTO Guests([Last Name], [First Name], Street, City, State, Zip, Phone, em" & _
        "ail, [Last Visit Date], Room) VALUES (@Param1, @Param2, @Street, @City, @State, " & _
        "@Zip, @Phone, @email, @Param3, @Room); SELECT [Last Name], [First Name], Street," & _
        " City, State, Zip, Phone, email, [Last Visit Date], Room FROM Guests WHERE (Phon" & _
        "e = @Phone)"
        Me.SqlInsertCommand1.Connection = Me.conGuests
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param1", System.Data.SqlDbType.NVarChar, 15, "Last Name"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param2", System.Data.SqlDbType.NVarChar, 25, "First Name"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Street", System.Data.SqlDbType.NVarChar, 50, "Street"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.NVarChar, 25, "City"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.NVarChar, 2, "State"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.NVarChar, 10, "Zip"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.NVarChar, 12, "Phone"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@email", System.Data.SqlDbType.NVarChar, 30, "email"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param3", System.Data.SqlDbType.NVarChar, 50, "Last Visit Date"))
        Me.SqlInsertCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Room", System.Data.SqlDbType.NVarChar, 50, "Room"))
        '
        'SqlUpdateCommand1
        '
        Me.SqlUpdateCommand1.CommandText = "UPDATE Guests SET [Last Name] = @Param4, [First Name] = @Param5, Street = @Street" & _
        ", City = @City, State = @State, Zip = @Zip, Phone = @Phone, email = @email, [Las" & _
        "t Visit Date] = @Param6, Room = @Room WHERE (Phone = @Original_Phone) AND (City" & _
        " = @Original_City OR @Original_City IS NULL AND City IS NULL) AND ([First Name]" & _
        " = @Original_First_Name OR @Original_First_Name IS NULL AND [First Name] IS NULL" & _
        ") AND ([Last Name] = @Original_Last_Name OR @Original_Last_Name IS NULL AND [La" & _
        "st Name] IS NULL) AND ([Last Visit Date] = @Original_Last_Visit_Date OR @Origina" & _
        "l_Last_Visit_Date IS NULL AND [Last Visit Date] IS NULL) AND (Room = @Original_R" & _
        "oom OR @Original_Room IS NULL AND Room IS NULL) AND (State = @Original_State OR " & _
        "@Original_State IS NULL AND State IS NULL) AND (Street = @Original_Street OR @Or" & _
        "iginal_Street IS NULL AND Street IS NULL) AND (Zip = @Original_Zip OR @Original_" & _
        "Zip IS NULL AND Zip IS NULL) AND (email = @Original_email OR @Original_email IS " & _
        "NULL AND email IS NULL); SELECT [Last Name], [First Name], Street, City, State, " & _
        "Zip, Phone, email, [Last Visit Date], Room FROM Guests WHERE (Phone = @Phone)"
        Me.SqlUpdateCommand1.Connection = Me.conGuests
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param4", System.Data.SqlDbType.NVarChar, 15, "Last Name"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param5", System.Data.SqlDbType.NVarChar, 25, "First Name"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Street", System.Data.SqlDbType.NVarChar, 50, "Street"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@City", System.Data.SqlDbType.NVarChar, 25, "City"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@State", System.Data.SqlDbType.NVarChar, 2, "State"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Zip", System.Data.SqlDbType.NVarChar, 10, "Zip"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Phone", System.Data.SqlDbType.NVarChar, 12, "Phone"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@email", System.Data.SqlDbType.NVarChar, 30, "email"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Param6", System.Data.SqlDbType.NVarChar, 50, "Last Visit Date"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Room", System.Data.SqlDbType.NVarChar, 50, "Room"))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.NVarChar, 12, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_First_Name", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "First Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Name", System.Data.SqlDbType.NVarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Visit_Date", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Visit Date", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Room", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Room", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.NVarChar, 2, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Street", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Street", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.NVarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlUpdateCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_email", System.Data.SqlDbType.NVarChar, 30, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "email", System.Data.DataRowVersion.Original, Nothing))
        '
        'SqlDeleteCommand1
        '
        Me.SqlDeleteCommand1.CommandText = "DELETE FROM Guests WHERE (Phone = @Original_Phone) AND (City = @Original_City OR " & _
        "@Original_City IS NULL AND City IS NULL) AND ([First Name] = @Original_First_Na" & _
        "me OR @Original_First_Name IS NULL AND [First Name] IS NULL) AND ([Last Name] = " & _
        "@Original_Last_Name OR @Original_Last_Name IS NULL AND [Last Name] IS NULL) AND" & _
        " ([Last Visit Date] = @Original_Last_Visit_Date OR @Original_Last_Visit_Date IS " & _
        "NULL AND [Last Visit Date] IS NULL) AND (Room = @Original_Room OR @Original_Room" & _
        " IS NULL AND Room IS NULL) AND (State = @Original_State OR @Original_State IS NU" & _
        "LL AND State IS NULL) AND (Street = @Original_Street OR @Original_Street IS NULL" & _
        " AND Street IS NULL) AND (Zip = @Original_Zip OR @Original_Zip IS NULL AND Zip I" & _
        "S NULL) AND (email = @Original_email OR @Original_email IS NULL AND email IS NUL" & _
        "L)"
        Me.SqlDeleteCommand1.Connection = Me.conGuests
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Phone", System.Data.SqlDbType.NVarChar, 12, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Phone", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_City", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "City", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_First_Name", System.Data.SqlDbType.NVarChar, 25, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "First Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Name", System.Data.SqlDbType.NVarChar, 15, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Name", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Last_Visit_Date", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Last Visit Date", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Room", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Room", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_State", System.Data.SqlDbType.NVarChar, 2, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "State", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Street", System.Data.SqlDbType.NVarChar, 50, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Street", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_Zip", System.Data.SqlDbType.NVarChar, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Zip", System.Data.DataRowVersion.Original, Nothing))
        Me.SqlDeleteCommand1.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Original_email", System.Data.SqlDbType.NVarChar, 30, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "email", System.Data.DataRowVersion.Original, Nothing))
        '
        'conGuests
        '
        Me.conGuests.ConnectionString = CType(configurationAppSettings.GetValue("conGuests.ConnectionString", GetType(System.String)), String)
        '
        'daGuests
        '
        Me.daGuests.DeleteCommand = Me.SqlDeleteCommand1
        Me.daGuests.InsertCommand = Me.SqlInsertCommand1
        Me.daGuests.SelectCommand = Me.SqlSelectCommand1
        Me.daGuests.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Guests", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("Last Name", "Last Name"), New System.Data.Common.DataColumnMapping("First Name", "First Name"), New System.Data.Common.DataColumnMapping("Street", "Street"), New System.Data.Common.DataColumnMapping("City", "City"), New System.Data.Common.DataColumnMapping("State", "State"), New System.Data.Common.DataColumnMapping("Zip", "Zip"), New System.Data.Common.DataColumnMapping("Phone", "Phone"), New System.Data.Common.DataColumnMapping("email", "email"), New System.Data.Common.DataColumnMapping("Last Visit Date", "Last Visit Date"), New System.Data.Common.DataColumnMapping("Room", "Room")})})
        Me.daGuests.UpdateCommand = Me.SqlUpdateCommand1
        '
        'dsGuests1
        '
        Me.dsGuests1.DataSetName = "dsGuests"
        Me.dsGuests1.Locale = New System.Globalization.CultureInfo("en-US")
        CType(Me.dsGuests1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

    'Must call Getdataset once per Guest form
    Public Function getDataset() As DataSet
        ' Fill opens and closes conGuests itself when closed, and adds rows to what dsGuests1
        ' already holds.
        daGuests.Fill(dsGuests1)
        ' Every call returns this one instance, so forms share the same edits.
        Return dsGuests1
    End Function
End Class
