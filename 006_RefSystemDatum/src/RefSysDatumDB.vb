' Loads reference-system data from a SQLite file in the data folder into cached lookup lists
' (countries, meridians, ellipsoids, projections) and fills Windows Forms combo boxes from those
' lists. InitRefSysDatumDB must run first: it opens the single module-level connection that every
' query here uses and fills the four lists, while ShutDownRefSysDatumDB closes the connection and
' sets the lists back to Nothing. Each country row carries an idname that names its own table of
' CountryRefSystemData rows. SetCountryList adds the country row and creates that table, and the
' ByCountryID methods insert, read and delete rows in it. The Cancel column marks deletion: the
' readers skip rows whose value is below CANCELVAL_NOTDELETED.
Imports AppSharedCS
Imports AppSharedCS.AppParameterSet
Imports System.Data.SQLite
Imports System.IO

Public Module RefSysDatumDB
    ''' <summary>
    ''' One row of the Countries table; idname is the name of the per-country table that
    ''' SetCountryList creates and that the ByCountryID methods query.
    ''' </summary>
    Public Class CountryRec

        ''' <summary>
        ''' -1 marks a record not read from the database; SetCountryList writes this value as the
        ''' row ID, so the caller must set it first, for example from GetIDForNewCountry.
        ''' </summary>
        Public sqlID As Integer
        Public name As String
        Public idname As String
        ''' <summary>
        ''' Holds the row's Cancel column; the constructor leaves it at 0, which equals
        ''' CANCELVAL_NOTDELETED.
        ''' </summary>
        Public fCancel As Integer


        Public Sub New()
            sqlID = -1
            name = ""
            idname = ""
        End Sub

        ''' <summary>
        ''' Combo boxes show items through ToString, so the country name is what appears in the
        ''' list.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class
    ''' <summary>
    ''' One row of the Meridians table; latDeg is filled from the Latitude column.
    ''' </summary>
    Public Class MeridianRec
        Public sqlID As Integer
        Public number As Integer
        Public name As String
        Public latDeg As Double

        Public Sub New()
            sqlID = -1
            number = -1
            name = ""
            latDeg = 0
        End Sub

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class
    ''' <summary>
    ''' One row of the Ellipsoides table, or the placeholder entry that ReadEllipsoidList puts at
    ''' index 0.
    ''' </summary>
    Public Class EllipsoidRec
        Public sqlID As Integer
        Public number As Integer
        Public name As String
        Public axis As Double
        Public flat As Double

        Public Sub New()
            sqlID = -1
            number = -1
            axis = 0
            flat = 0
        End Sub

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class
    ''' <summary>
    ''' One row of the Projections table; fCancel keeps the row's Cancel value as read.
    ''' </summary>
    Public Class ProjectionRec
        Public sqlID As Integer
        Public number As Integer
        Public name As String

        Public fCancel As Integer

        Public Sub New()
            sqlID = -1
            number = -1
            name = ""
        End Sub

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    ''' <summary>
    ''' One row of a per-country table. Most fields map to a column of the same name, except
    ''' Scale_nonppm, ScaleFactor_ppm and ScaleFactor_ppm_Year, which map to Scale, ScaleFactor and
    ''' ScaleFactor_Year in the insert, the read and the CREATE TABLE statement.
    ''' </summary>
    Public Class CountryRefSystemData

        Public sqlID As Integer

        ''' <summary>
        ''' Compared against the CANCELVAL_* constants; the reader only returns rows whose value is
        ''' at least CANCELVAL_NOTDELETED.
        ''' </summary>
        Public Cancel As Int16
        ' CAMPI AL MOMENTO IN USO
        Public TransformationName As String
        Public ProjectionName As String
        Public DatumName As String
        Public EllipsoidName As String
        Public MeridianName As String
        Public ProjectionNumber As Integer
        Public Scale_nonppm As Double
        Public FalseEast As Double
        Public FalseNorth As Double
        Public CentralMeridian As Double
        Public LatitudeOrigin As Double
        Public ParallelNorth As Double
        Public ParallelSouth As Double
        Public Azimut As Double
        Public RectG As Double

        ' CAMPI DA ELABORARE
        Public MeridianOrigin As Double
        Public ScaleFactor_ppm As Double
        Public Tx As Double
        Public Ty As Double
        Public Tz As Double
        Public Rx As Double
        Public Ry As Double
        Public Rz As Double
        Public Epoch_year As Integer
        Public ScaleFactor_ppm_Year As Double
        Public Tx_Year As Double
        Public Ty_Year As Double
        Public Tz_Year As Double
        Public Rx_Year As Double
        Public Ry_Year As Double
        Public Rz_Year As Double
        Public MajorAxis As Double
        Public Flat As Double
        Public MeasureType As Integer
        Public StatePlane As Integer
        ''' <summary>
        ''' The constructor delegates to Reset, so a new object and a reset one start from the same
        ''' defaults.
        ''' </summary>
        Public Sub New()
            Call Reset()
        End Sub

        ''' <summary>
        ''' The integer fields sqlID, ProjectionNumber, Epoch_year, MeasureType and StatePlane reset
        ''' to -1, which marks them as unset. Doubles reset to 0, names to empty strings, and Cancel
        ''' to not deleted.
        ''' </summary>
        Public Sub Reset()
            sqlID = -1
            Cancel = CANCELVAL_NOTDELETED

            TransformationName = ""
            ProjectionName = ""
            DatumName = ""
            EllipsoidName = ""
            MeridianName = ""
            ProjectionNumber = -1
            Scale_nonppm = 0
            FalseEast = 0
            FalseNorth = 0
            CentralMeridian = 0
            LatitudeOrigin = 0
            ParallelNorth = 0
            ParallelSouth = 0
            Azimut = 0
            RectG = 0

            MeridianOrigin = 0
            ScaleFactor_ppm = 0
            Tx = 0
            Ty = 0
            Tz = 0
            Rx = 0
            Ry = 0
            Rz = 0
            Epoch_year = -1
            ScaleFactor_ppm_Year = 0
            Tx_Year = 0
            Ty_Year = 0
            Tz_Year = 0
            Rx_Year = 0
            Ry_Year = 0
            Rz_Year = 0
            MajorAxis = 0
            Flat = 0
            MeasureType = -1
            StatePlane = -1
        End Sub

        ''' <summary>
        ''' Builds a new instance and copies the listed fields into it; the copy's other state is
        ''' whatever the constructor's Reset gives.
        ''' </summary>
        Public Function Clone() As CountryRefSystemData
            Return New CountryRefSystemData With {
                    .sqlID = Me.sqlID,
                    .TransformationName = Me.TransformationName,
                    .ProjectionName = Me.ProjectionName,
                    .DatumName = Me.DatumName,
                    .EllipsoidName = Me.EllipsoidName,
                    .MeridianName = Me.MeridianName,
                    .ProjectionNumber = Me.ProjectionNumber,
                    .Scale_nonppm = Me.Scale_nonppm,
                    .FalseEast = Me.FalseEast,
                    .FalseNorth = Me.FalseNorth,
                    .CentralMeridian = Me.CentralMeridian,
                    .LatitudeOrigin = Me.LatitudeOrigin,
                    .ParallelNorth = Me.ParallelNorth,
                    .ParallelSouth = Me.ParallelSouth,
                    .Azimut = Me.Azimut,
                    .RectG = Me.RectG,
                    .MeridianOrigin = Me.MeridianOrigin,
                    .ScaleFactor_ppm = Me.ScaleFactor_ppm,
                    .Tx = Me.Tx,
                    .Ty = Me.Ty,
                    .Tz = Me.Tz,
                    .Rx = Me.Rx,
                    .Ry = Me.Ry,
                    .Rz = Me.Rz,
                    .Epoch_year = Me.Epoch_year,
                    .ScaleFactor_ppm_Year = Me.ScaleFactor_ppm_Year,
                    .Tx_Year = Me.Tx_Year,
                    .Ty_Year = Me.Ty_Year,
                    .Tz_Year = Me.Tz_Year,
                    .Rx_Year = Me.Rx_Year,
                    .Ry_Year = Me.Ry_Year,
                    .Rz_Year = Me.Rz_Year,
                    .MajorAxis = Me.MajorAxis,
                    .Flat = Me.Flat,
                    .MeasureType = Me.MeasureType,
                    .StatePlane = Me.StatePlane
                }
        End Function

        ''' <summary>
        ''' Builds the display text used by combo boxes and by RefSysList_LoadComboBox_Filtered. For
        ''' example, ProjectionName "UTM" with DatumName "X" gives "UTM / X". "UTM" with a blank
        ''' datum gives "UTM / ". Only when both are blank after Trim is TransformationName
        ''' returned.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim t As String

            t = ProjectionName
            Dim n = DatumName
            If Trim(t) = "" And Trim(n) = "" Then
                t = TransformationName
            Else
                t = t & " / " & n
            End If

            Return t
        End Function

    End Class

    ''' <summary>
    ''' Soft-delete markers for the Cancel column. The readers keep rows with Cancel &gt;=
    ''' CANCELVAL_NOTDELETED, so both CANCELVAL_NOTDELETED and CANCELVAL_USERENTRY rows load and
    ''' CANCELVAL_DELETED rows are skipped.
    ''' </summary>
    Public Const CANCELVAL_DELETED As Integer = -1
    Public Const CANCELVAL_NOTDELETED As Integer = 0
    Public Const CANCELVAL_USERENTRY As Integer = 1

    ''' <summary>
    ''' True only after SQLConn.Open succeeds; ShutDownRefSysDatumDB uses it to decide whether there
    ''' is a connection to close.
    ''' </summary>
    Public InitOk As Boolean = False
    ''' <summary>
    ''' The one connection behind every query in this module. It is Nothing before initialization
    ''' and after shutdown, and the query methods other than CheckIfTableExists do not check it
    ''' first.
    ''' </summary>
    Private SQLConn As SQLiteConnection = Nothing

    ''' <summary>
    ''' These lists stay Nothing until InitRefSysDatumDB fills them and return to Nothing on
    ''' shutdown; the combo loaders test for Nothing before iterating.
    ''' </summary>
    Public CountryList As List(Of CountryRec) = Nothing
    Public MeridianList As List(Of MeridianRec) = Nothing
    Public EllipsoidList As List(Of EllipsoidRec) = Nothing
    Public ProjectionList As List(Of ProjectionRec) = Nothing

    ''' <summary>
    ''' Declared without a return type, so the Boolean result comes back as Object. It returns False
    ''' when the database file is missing or cannot be opened, and True once the four lists are
    ''' loaded.
    ''' </summary>
    Public Function InitRefSysDatumDB()
        ' Re-initializing first closes the previous connection and drops the cached lists, so a
        ' second call starts from a clean state.
        If InitOk = True Then
            ShutDownRefSysDatumDB()
        End If


        ' The folder path is joined to the file name with no separator added, so GetDataFolder's
        ' result must already end with one.
        Dim myDBPath As String = GetDataFolder() & "ReferenceSystemsData.db3"

        ' A missing file returns before any connection object exists, leaving InitOk False.
        If Not File.Exists(myDBPath) Then
            Return False
        End If
        Dim myConnString As String = "Data Source=" & myDBPath & ";Version=3"

        SQLConn = New SQLiteConnection(myConnString, True)
        Try
            ' InitOk is set only after Open succeeds; on failure the connection is disposed and
            ' cleared, so the module goes back to its uninitialized state.
            SQLConn.Open()
            InitOk = True
        Catch
            SQLConn.Dispose()
            SQLConn = Nothing
            Return False
        End Try

        ' The list readers run outside the Try, so a missing table or column throws to the caller
        ' with InitOk already True and the connection open.
        Call ReadCountryList()
        Call ReadMeridianList()
        Call ReadEllipsoidList()
        Call ReadProjectionList()

        Return True
    End Function

    ''' <summary>
    ''' When InitOk is False the connection is left alone, but the lists are still cleared, so
    ''' calling this more than once does no harm.
    ''' </summary>
    Public Sub ShutDownRefSysDatumDB()
        If InitOk = True Then
            InitOk = False
            SQLConn.Close()
            SQLConn.Dispose()
            SQLConn = Nothing
        End If

        CountryList = Nothing
        MeridianList = Nothing
        EllipsoidList = Nothing
        ProjectionList = Nothing
    End Sub

    ''' <summary>
    ''' Wraps a name in double quotes and doubles any quote inside it, so SQLite reads it as one
    ''' identifier. For example, my"tab becomes "my""tab".
    ''' </summary>
    Private Function QuoteIdentifier(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Counts sqlite_master entries of type table with the trimmed name. Any exception, including
    ''' one from SQLConn being Nothing, ends in the final Return False.
    ''' </summary>
    Public Function CheckIfTableExists(name As String) As Boolean
        Try
            Dim sqlQuery As String = "select count(*) as c from sqlite_master where type ='table' and name = @name;"

            Dim sqlCmd As SQLiteCommand
            sqlCmd = SQLConn.CreateCommand
            sqlCmd.CommandText = sqlQuery
            sqlCmd.Parameters.AddWithValue("@name", name.Trim())
            Dim SQLReadData As SQLiteDataReader
            SQLReadData = sqlCmd.ExecuteReader()

            ' count(*) without GROUP BY yields one row, so this branch is the normal path and
            ' returns whether the count is above zero.
            If SQLReadData.HasRows = True Then
                SQLReadData.Read()
                Dim val As Integer = SQLReadData.GetInt32(0)
                SQLReadData.Close()
                Return val > 0
            End If

            ' Non mi e' ovvio cosa fare nel caso la query non ritorni righe. Per il momento la considero come una assenza di tabella.
            SQLReadData.Close()

        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds CountryList from scratch, sorted by NAME. Column positions are looked up once
    ''' before the loop; GetOrdinal throws if a column is missing.
    ''' </summary>
    Private Sub ReadCountryList()
        CountryList = New List(Of CountryRec)(64)

        Dim sqlCmd As SQLiteCommand
        sqlCmd = SQLConn.CreateCommand
        sqlCmd.CommandText = "Select * FROM Countries ORDER BY NAME;"
        Dim SQLReadData As SQLiteDataReader
        SQLReadData = sqlCmd.ExecuteReader()

        Dim ID As Integer = SQLReadData.GetOrdinal("ID")
        Dim NAME As Integer = SQLReadData.GetOrdinal("NAME")
        Dim IDNAME As Integer = SQLReadData.GetOrdinal("IDNAME")
        Dim Cancel As Integer = SQLReadData.GetOrdinal("Cancel")

        While (SQLReadData.Read())

            ' Rows marked CANCELVAL_DELETED (or any lower value) are left out of the list.
            If SQLReadData.GetInt32(Cancel) < CANCELVAL_NOTDELETED Then Continue While

            Dim myRec As New CountryRec
            myRec.sqlID = SQLReadData.GetInt32(ID)
            myRec.name = SQLReadData.GetString(NAME)
            myRec.idname = SQLReadData.GetString(IDNAME)
            myRec.fCancel = SQLReadData.GetInt32(Cancel)
            CountryList.Add(myRec)
        End While
        SQLReadData.Close()
        sqlCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Returns one more than the highest ID in Countries; for IDs 3 and 7 it gives 8. An empty
    ''' table makes max return NULL, which the IsDBNull test turns into 1. The number is not
    ''' reserved, so two calls before an insert return the same value.
    ''' </summary>
    Public Function GetIDForNewCountry() As Integer
        Dim sqlCmd As SQLiteCommand
        sqlCmd = SQLConn.CreateCommand
        sqlCmd.CommandText = "Select max(ID) as M FROM Countries;"
        Dim SQLReadData As SQLiteDataReader
        SQLReadData = sqlCmd.ExecuteReader()

        If SQLReadData.Read() = True AndAlso Not SQLReadData.IsDBNull(0) Then
            Dim val As Integer = SQLReadData.GetInt32(0)
            SQLReadData.Close()
            sqlCmd.Dispose()

            Return val + 1
        Else
            SQLReadData.Close()
            sqlCmd.Dispose()

            Return 1

        End If
    End Function

    ''' <summary>
    ''' Inserts the country row, reloads CountryList, then creates the country's own table named
    ''' after rec.idname. Any exception returns False. If the insert succeeded but CREATE TABLE
    ''' fails, the Countries row stays and CountryList already includes it.
    ''' </summary>
    Public Function SetCountryList(Paese As String, rec As CountryRec) As Boolean
        Try
            Dim sqlCmd As SQLiteCommand = SQLConn.CreateCommand

            ' ID and Cancel are formatted into the text as integers, while the two strings are
            ' bound as parameters.
            sqlCmd.CommandText = "INSERT INTO Countries (ID ,NAME, IDNAME, Cancel) VALUES ( " &
                rec.sqlID.ToString & "," &
                "@name" & "," &
                "@idname" & "," &
                rec.fCancel.ToString & " );"
            sqlCmd.Parameters.AddWithValue("@name", rec.name)
            sqlCmd.Parameters.AddWithValue("@idname", rec.idname)
            sqlCmd.ExecuteNonQuery()
            ' The parameters are cleared so the same command object can run the CREATE TABLE
            ' statement next.
            sqlCmd.Parameters.Clear()

            ' The reload happens before the table is created, so CountryList reflects the new row
            ' even if the next step throws.
            Call ReadCountryList()

            ' This column list must stay in step with the INSERT in
            ' SetCountryRefSystemDataListByCountryID and with the GetOrdinal names in
            ' GetCountryRefSystemDataListByCountryID; adding a field means changing all three.
            sqlCmd.CommandText = "CREATE TABLE " & QuoteIdentifier(rec.idname) & " ([ID] INTEGER PRIMARY KEY ASC, [TransformationName] CHAR, [ProjectionName] CHAR, [DatumName] CHAR,
            [EllipsoidName] CHAR, [MeridianName] CHAR, [ProjectionNumber] INTEGER, [Scale] DOUBLE, [FalseEast] DOUBLE, [FalseNorth] DOUBLE, 
            [CentralMeridian] DOUBLE, [LatitudeOrigin] DOUBLE, [ParallelNorth] DOUBLE, [ParallelSouth] DOUBLE, [Azimut] DOUBLE, [RectG] DOUBLE,
            [MeridianOrigin] DOUBLE, [ScaleFactor] DOUBLE, [Tx] DOUBLE, [Ty] DOUBLE, [Tz] DOUBLE, [Rx] DOUBLE, [Ry] DOUBLE, [Rz] DOUBLE, 
            [Epoch_year] INTEGER,[ScaleFactor_Year] DOUBLE, [Tx_Year] DOUBLE, [Ty_Year] DOUBLE, [Tz_Year] DOUBLE, [Rx_Year] DOUBLE, [Ry_Year] DOUBLE, [Rz_Year] DOUBLE, 
            [MajorAxis] DOUBLE, [Flat] DOUBLE, [MeasureType] INTEGER, [StatePlane] INTEGER, [Cancel] INT);"
            sqlCmd.ExecuteNonQuery()

            sqlCmd.Dispose()

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds MeridianList with no ORDER BY, so entries keep the order in which SQLite returns
    ''' them; deleted rows are skipped.
    ''' </summary>
    Private Sub ReadMeridianList()
        MeridianList = New List(Of MeridianRec)(64)

        Dim sqlCmd As SQLiteCommand
        sqlCmd = SQLConn.CreateCommand
        sqlCmd.CommandText = "Select * FROM Meridians;"
        Dim SQLReadData As SQLiteDataReader
        SQLReadData = sqlCmd.ExecuteReader()

        Dim ID As Integer = SQLReadData.GetOrdinal("ID")
        Dim NUMBER As Integer = SQLReadData.GetOrdinal("NUMBER")
        Dim NAME As Integer = SQLReadData.GetOrdinal("NAME")
        Dim LAT As Integer = SQLReadData.GetOrdinal("Latitude")
        Dim Cancel As Integer = SQLReadData.GetOrdinal("Cancel")

        While (SQLReadData.Read())

            If SQLReadData.GetInt32(Cancel) < CANCELVAL_NOTDELETED Then Continue While

            Dim myRec As New MeridianRec
            myRec.sqlID = SQLReadData.GetInt32(ID)
            myRec.number = SQLReadData.GetInt32(NUMBER)
            myRec.name = SQLReadData.GetString(NAME)
            myRec.latDeg = SQLReadData.GetDouble(LAT)
            MeridianList.Add(myRec)
        End While
        SQLReadData.Close()
        sqlCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds EllipsoidList. Index 0 is always the placeholder built here, and database rows
    ''' follow it.
    ''' </summary>
    Private Sub ReadEllipsoidList()
        EllipsoidList = New List(Of EllipsoidRec)(64)

        ' Aggiungo in testa un elemento piu' fittizio e non presente sul database..
        ' serve per gestire il caso quando il datum non e' selezionato ma ho
        ' comunque bisogno che un ellissoide sia definito.
        Dim myRec As New EllipsoidRec
        myRec.sqlID = -1
        myRec.number = -1
        ' The name "Null" is the marker EllipsoidList_LoadComboBox checks when it is asked to
        ' leave the placeholder out.
        myRec.name = "Null"
        myRec.axis = 6378137.0
        myRec.flat = 298.257223563

        EllipsoidList.Add(myRec)

        Dim sqlCmd As SQLiteCommand
        sqlCmd = SQLConn.CreateCommand
        sqlCmd.CommandText = "Select * FROM Ellipsoides;"
        Dim SQLReadData As SQLiteDataReader
        SQLReadData = sqlCmd.ExecuteReader()

        ' When the table has no rows, the ordinal lookups are skipped and the list holds only the
        ' placeholder.
        If SQLReadData.HasRows = True Then

            Dim ID As Integer = SQLReadData.GetOrdinal("ID")
            Dim NUMBER As Integer = SQLReadData.GetOrdinal("NUMBER")
            Dim NAME As Integer = SQLReadData.GetOrdinal("NAME")
            Dim AXIS As Integer = SQLReadData.GetOrdinal("AXIS")
            Dim FLAT As Integer = SQLReadData.GetOrdinal("FLAT")
            Dim Cancel As Integer = SQLReadData.GetOrdinal("Cancel")

            While (SQLReadData.Read())

                If SQLReadData.GetInt32(Cancel) < CANCELVAL_NOTDELETED Then Continue While

                myRec = New EllipsoidRec
                myRec.sqlID = SQLReadData.GetInt32(ID)
                myRec.number = SQLReadData.GetInt32(NUMBER)
                myRec.name = SQLReadData.GetString(NAME)
                myRec.axis = SQLReadData.GetDouble(AXIS)
                myRec.flat = SQLReadData.GetDouble(FLAT)
                EllipsoidList.Add(myRec)
            End While
        End If
        SQLReadData.Close()
        sqlCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds ProjectionList; with no rows it stays an empty list rather than Nothing.
    ''' </summary>
    Private Sub ReadProjectionList()
        ProjectionList = New List(Of ProjectionRec)(64)

        Dim sqlCmd As SQLiteCommand
        sqlCmd = SQLConn.CreateCommand
        sqlCmd.CommandText = "Select * FROM Projections;"
        Dim SQLReadData As SQLiteDataReader
        SQLReadData = sqlCmd.ExecuteReader()

        If SQLReadData.HasRows = True Then

            Dim ID As Integer = SQLReadData.GetOrdinal("ID")
            Dim NUMBER As Integer = SQLReadData.GetOrdinal("NUMBER")
            Dim NAME As Integer = SQLReadData.GetOrdinal("NAME")
            Dim Cancel As Integer = SQLReadData.GetOrdinal("Cancel")

            While (SQLReadData.Read())

                If SQLReadData.GetInt32(Cancel) < CANCELVAL_NOTDELETED Then Continue While

                Dim myRec As New ProjectionRec
                myRec.sqlID = SQLReadData.GetInt32(ID)
                myRec.number = SQLReadData.GetInt32(NUMBER)
                myRec.name = SQLReadData.GetString(NAME)
                myRec.fCancel = SQLReadData.GetInt32(Cancel)
                ProjectionList.Add(myRec)
            End While
        End If
        SQLReadData.Close()
        sqlCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Declared without a return type and returns True, as Object, unless a statement throws;
    ''' nothing here catches exceptions. It deletes the row whose rowid is ind from the country's
    ''' table. Only when fl is True and indC &gt; 0 does it also remove the Countries row with rowid
    ''' indC, drop the whole table and reload CountryList. For example, fl True with indC 0 deletes
    ''' just the one record.
    ''' </summary>
    Public Function DelCountryRefSystemDataListByCountryID(countryId As String, ind As Integer, indC As Integer, fl As Boolean)
        Dim sqlCmd As SQLiteCommand = SQLConn.CreateCommand

        ' Rimozione della tabella Records
        sqlCmd.CommandText = "DELETE FROM " & QuoteIdentifier(countryId) & " WHERE `_rowid_` IN ('" & ind.ToString & "');"
        sqlCmd.ExecuteNonQuery()

        ' rimozione nella tabella Countries e tabella compelta
        If fl = True And indC > 0 Then

            sqlCmd.CommandText = "DELETE FROM `Countries` WHERE `_rowid_` IN ('" & indC.ToString & "');"
            sqlCmd.ExecuteNonQuery()

            ' The table is dropped after its Countries row is gone, and CountryList is reloaded
            ' only after both steps succeed.
            sqlCmd.CommandText = "DROP TABLE " & QuoteIdentifier(countryId) & ";"
            sqlCmd.ExecuteNonQuery()
            Call ReadCountryList()

        End If

        sqlCmd.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' Inserts one record as literal SQL text and returns True unless a statement throws, since no
    ''' exception is caught here. sqlID becomes the table's INTEGER PRIMARY KEY, so an ID already
    ''' present makes ExecuteNonQuery throw. Each number is written with ToString, and any comma is
    ''' replaced by a dot so a decimal-comma culture still gives a SQL numeric literal, for example
    ''' 0,9996 becomes 0.9996. Strings go through StringUtils.FixStringForSQL and are wrapped in
    ''' single quotes.
    ''' </summary>
    Public Function SetCountryRefSystemDataListByCountryID(countryId As String, rec_list As CountryRefSystemData) As Boolean

        Dim sqlCmd As SQLiteCommand = SQLConn.CreateCommand

        'tabella Records
        sqlCmd.CommandText = "INSERT INTO " & QuoteIdentifier(countryId) & " (ID ,TransformationName, ProjectionName, DatumName,
            EllipsoidName, MeridianName, ProjectionNumber, Scale, FalseEast,FalseNorth, 
            CentralMeridian, LatitudeOrigin, ParallelNorth, ParallelSouth, Azimut, RectG,
            MeridianOrigin, ScaleFactor, Tx, Ty, Tz, Rx, Ry, Rz, 
            Epoch_year,ScaleFactor_Year, Tx_Year, Ty_Year, Tz_Year, Rx_Year, Ry_Year, Rz_Year, 
            MajorAxis, Flat, MeasureType, StatePlane ,Cancel) VALUES ( " &
             rec_list.sqlID.ToString.Replace(",", ".") & "," &
             "'" & StringUtils.FixStringForSQL(rec_list.TransformationName) & "'" & "," &
             "'" & StringUtils.FixStringForSQL(rec_list.ProjectionName) & "'" & "," &
             "'" & StringUtils.FixStringForSQL(rec_list.DatumName) & "'" & "," &
             "'" & StringUtils.FixStringForSQL(rec_list.EllipsoidName) & "'" & "," &
             "'" & StringUtils.FixStringForSQL(rec_list.MeridianName) & "'" & "," &
             rec_list.ProjectionNumber.ToString.Replace(",", ".") & "," &
             rec_list.Scale_nonppm.ToString.Replace(",", ".") & "," &
             rec_list.FalseEast.ToString.Replace(",", ".") & "," &
             rec_list.FalseNorth.ToString.Replace(",", ".") & "," &
             rec_list.CentralMeridian.ToString.Replace(",", ".") & "," &
             rec_list.LatitudeOrigin.ToString.Replace(",", ".") & "," &
             rec_list.ParallelNorth.ToString.Replace(",", ".") & "," &
             rec_list.ParallelSouth.ToString.Replace(",", ".") & "," &
             rec_list.Azimut.ToString.Replace(",", ".") & "," &
             rec_list.RectG.ToString.Replace(",", ".") & "," &
             rec_list.MeridianOrigin.ToString.Replace(",", ".") & "," &
             rec_list.ScaleFactor_ppm.ToString.Replace(",", ".") & "," &
             rec_list.Tx.ToString.Replace(",", ".") & "," &
             rec_list.Ty.ToString.Replace(",", ".") & "," &
             rec_list.Tz.ToString.Replace(",", ".") & "," &
             rec_list.Rx.ToString.Replace(",", ".") & "," &
             rec_list.Ry.ToString.Replace(",", ".") & "," &
             rec_list.Rz.ToString.Replace(",", ".") & "," &
             rec_list.Epoch_year.ToString.Replace(",", ".") & "," &
             rec_list.ScaleFactor_ppm_Year.ToString.Replace(",", ".") & "," &
             rec_list.Tx_Year.ToString.Replace(",", ".") & "," &
             rec_list.Ty_Year.ToString.Replace(",", ".") & "," &
             rec_list.Tz_Year.ToString.Replace(",", ".") & "," &
             rec_list.Rx_Year.ToString.Replace(",", ".") & "," &
             rec_list.Ry_Year.ToString.Replace(",", ".") & "," &
             rec_list.Rz_Year.ToString.Replace(",", ".") & "," &
             rec_list.MajorAxis.ToString.Replace(",", ".") & "," &
             rec_list.Flat.ToString.Replace(",", ".") & "," &
             rec_list.MeasureType.ToString.Replace(",", ".") & "," &
             rec_list.StatePlane.ToString.Replace(",", ".") & "," &
             rec_list.Cancel.ToString.Replace(",", ".") & " );"

        sqlCmd.ExecuteNonQuery()

        sqlCmd.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Same check as the one-argument overload, but against the connection passed in, so it can
    ''' test a database other than SQLConn.
    ''' </summary>
    Public Function CheckIfTableExists(db As SQLiteConnection, name As String) As Boolean
        Try
            Dim sqlQuery As String = "select count(*) as c from sqlite_master where type ='table' and name = @name;"

            Dim sqlCmd As SQLiteCommand
            sqlCmd = db.CreateCommand
            sqlCmd.CommandText = sqlQuery
            sqlCmd.Parameters.AddWithValue("@name", name.Trim())
            Dim SQLReadData As SQLiteDataReader
            SQLReadData = sqlCmd.ExecuteReader()

            If SQLReadData.HasRows = True Then
                SQLReadData.Read()
                Dim val As Integer = SQLReadData.GetInt32(0)
                SQLReadData.Close()
                Return val > 0
            End If

            ' Non mi e' ovvio cosa fare nel caso la query non ritorni righe. Per il momento la considero come una assenza di tabella.
            SQLReadData.Close()

        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty countryId or a missing table. It also returns Nothing when the
    ''' table exists but no row matches, because the list is created only inside the HasRows branch.
    ''' With limitToThisID 5 the query text is SELECT * FROM "T" WHERE [ID] = 5 AND [Cancel] &gt;=
    ''' 0; for a table named T. Any value of 0 or less drops the ID condition.
    ''' </summary>
    Public Function GetCountryRefSystemDataListByCountryID(countryId As String, Optional limitToThisID As Integer = -1) As List(Of CountryRefSystemData)

        If countryId = "" Then Return Nothing

        If CheckIfTableExists(SQLConn, countryId) = False Then
            Return Nothing
        End If

        Dim myList As List(Of CountryRefSystemData) = Nothing

        Dim sqlCmd As SQLiteCommand
        sqlCmd = SQLConn.CreateCommand

        Dim s As String
        s = "SELECT * FROM " & QuoteIdentifier(countryId) & " WHERE "
        If limitToThisID > 0 Then
            s = s & "[ID] = " & limitToThisID.ToString & " AND "
        End If
        s = s & "[Cancel] >= " & CANCELVAL_NOTDELETED & ";"

        sqlCmd.CommandText = s
        Dim SQLReadData As SQLiteDataReader
        SQLReadData = sqlCmd.ExecuteReader()

        ' Column positions are resolved once per query, and all fields except Cancel are read by
        ' the same names that SetCountryList's CREATE TABLE defines.
        If SQLReadData.HasRows = True Then

            Dim ID As Integer = SQLReadData.GetOrdinal("ID")
            Dim TransformationName As Integer = SQLReadData.GetOrdinal("TransformationName")
            Dim ProjectionName As Integer = SQLReadData.GetOrdinal("ProjectionName")
            Dim DatumName As Integer = SQLReadData.GetOrdinal("DatumName")

            Dim EllipsoidName As Integer = SQLReadData.GetOrdinal("EllipsoidName")
            Dim MeridianName As Integer = SQLReadData.GetOrdinal("MeridianName")
            Dim ProjectionNumber As Integer = SQLReadData.GetOrdinal("ProjectionNumber")
            Dim Scale As Integer = SQLReadData.GetOrdinal("Scale")
            Dim FalseEast As Integer = SQLReadData.GetOrdinal("FalseEast")
            Dim FalseNorth As Integer = SQLReadData.GetOrdinal("FalseNorth")
            Dim CentralMeridian As Integer = SQLReadData.GetOrdinal("CentralMeridian")

            Dim LatitudeOrigin As Integer = SQLReadData.GetOrdinal("LatitudeOrigin")
            Dim ParallelNorth As Integer = SQLReadData.GetOrdinal("ParallelNorth")
            Dim ParallelSouth As Integer = SQLReadData.GetOrdinal("ParallelSouth")
            Dim Azimut As Integer = SQLReadData.GetOrdinal("Azimut")
            Dim RectG As Integer = SQLReadData.GetOrdinal("RectG")
            Dim MeridianOrigin As Integer = SQLReadData.GetOrdinal("MeridianOrigin")
            Dim ScaleFactor As Integer = SQLReadData.GetOrdinal("ScaleFactor")
            Dim Tx As Integer = SQLReadData.GetOrdinal("Tx")
            Dim Ty As Integer = SQLReadData.GetOrdinal("Ty")
            Dim Tz As Integer = SQLReadData.GetOrdinal("Tz")
            Dim Rx As Integer = SQLReadData.GetOrdinal("Rx")
            Dim Ry As Integer = SQLReadData.GetOrdinal("Ry")
            Dim Rz As Integer = SQLReadData.GetOrdinal("Rz")
            Dim Epoch_year As Integer = SQLReadData.GetOrdinal("Epoch_year")
            Dim ScaleFactor_Year As Integer = SQLReadData.GetOrdinal("ScaleFactor_Year")
            Dim Tx_Year As Integer = SQLReadData.GetOrdinal("Tx_Year")
            Dim Ty_Year As Integer = SQLReadData.GetOrdinal("Ty_Year")
            Dim Tz_Year As Integer = SQLReadData.GetOrdinal("Tz_Year")
            Dim Rx_Year As Integer = SQLReadData.GetOrdinal("Rx_Year")
            Dim Ry_Year As Integer = SQLReadData.GetOrdinal("Ry_Year")
            Dim Rz_Year As Integer = SQLReadData.GetOrdinal("Rz_Year")

            Dim MajorAxis As Integer = SQLReadData.GetOrdinal("MajorAxis")
            Dim Flat As Integer = SQLReadData.GetOrdinal("Flat")
            Dim MeasureType As Integer = SQLReadData.GetOrdinal("MeasureType")
            Dim StatePlane As Integer = SQLReadData.GetOrdinal("StatePlane")
            Dim Cancel As Short = SQLReadData.GetOrdinal("Cancel")

            myList = New List(Of CountryRefSystemData)(16)

            While (SQLReadData.Read())

                ' Each row becomes a fresh object, so fields are filled from the row and nothing
                ' carries over from a previous row.
                Dim myRecDetail As New CountryRefSystemData
                myRecDetail.sqlID = SQLReadData.GetInt32(ID)
                myRecDetail.Cancel = SQLReadData.GetInt32(Cancel)

                ' Each column is read with a typed getter, so every column must hold a value; rows
                ' inserted by SetCountryRefSystemDataListByCountryID fill every column.
                myRecDetail.TransformationName = SQLReadData.GetString(TransformationName)
                myRecDetail.ProjectionName = SQLReadData.GetString(ProjectionName)
                myRecDetail.DatumName = SQLReadData.GetString(DatumName)
                myRecDetail.EllipsoidName = SQLReadData.GetString(EllipsoidName)
                myRecDetail.MeridianName = SQLReadData.GetString(MeridianName)
                myRecDetail.ProjectionNumber = SQLReadData.GetInt32(ProjectionNumber)
                myRecDetail.Scale_nonppm = SQLReadData.GetDouble(Scale)
                myRecDetail.FalseEast = SQLReadData.GetDouble(FalseEast)
                myRecDetail.FalseNorth = SQLReadData.GetDouble(FalseNorth)
                myRecDetail.CentralMeridian = SQLReadData.GetDouble(CentralMeridian)

                myRecDetail.LatitudeOrigin = SQLReadData.GetDouble(LatitudeOrigin)
                myRecDetail.ParallelNorth = SQLReadData.GetDouble(ParallelNorth)
                myRecDetail.ParallelSouth = SQLReadData.GetDouble(ParallelSouth)
                myRecDetail.Azimut = SQLReadData.GetDouble(Azimut)
                myRecDetail.RectG = SQLReadData.GetDouble(RectG)
                myRecDetail.MeridianOrigin = SQLReadData.GetDouble(MeridianOrigin)
                myRecDetail.ScaleFactor_ppm = SQLReadData.GetDouble(ScaleFactor)
                myRecDetail.Tx = SQLReadData.GetDouble(Tx)
                myRecDetail.Ty = SQLReadData.GetDouble(Ty)
                myRecDetail.Tz = SQLReadData.GetDouble(Tz)
                myRecDetail.Rx = SQLReadData.GetDouble(Rx)
                myRecDetail.Ry = SQLReadData.GetDouble(Ry)
                myRecDetail.Rz = SQLReadData.GetDouble(Rz)
                myRecDetail.Epoch_year = SQLReadData.GetInt32(Epoch_year)
                myRecDetail.ScaleFactor_ppm_Year = SQLReadData.GetDouble(ScaleFactor_Year)
                myRecDetail.Tx_Year = SQLReadData.GetDouble(Tx_Year)
                myRecDetail.Ty_Year = SQLReadData.GetDouble(Ty_Year)
                myRecDetail.Tz_Year = SQLReadData.GetDouble(Tz_Year)
                myRecDetail.Rx_Year = SQLReadData.GetDouble(Rx_Year)
                myRecDetail.Ry_Year = SQLReadData.GetDouble(Ry_Year)
                myRecDetail.Rz_Year = SQLReadData.GetDouble(Rz_Year)

                myRecDetail.MajorAxis = SQLReadData.GetDouble(MajorAxis)
                myRecDetail.Flat = SQLReadData.GetDouble(Flat)
                myRecDetail.MeasureType = SQLReadData.GetInt32(MeasureType)
                myRecDetail.StatePlane = SQLReadData.GetInt32(StatePlane)

                myList.Add(myRecDetail)
            End While
        End If
        SQLReadData.Close()
        sqlCmd.Dispose()

        Return myList
    End Function

    ''' <summary>
    ''' DataSource is cleared first because Windows Forms does not allow Items to be changed while a
    ''' DataSource is bound. Items are the CountryRec objects themselves, shown through their
    ''' ToString.
    ''' </summary>
    Public Sub CountryList_LoadComboBox(combo As ComboBox)
        combo.DataSource = Nothing

        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(CountryList) Then
            For Each item As CountryRec In CountryList
                combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds the items to those whose name contains the filter, ignoring case; an empty filter
    ''' keeps all of them. For example, "LAND" becomes "land" and matches Finland and Poland. The
    ''' caret position and selection length are saved before the rebuild and restored after it, so
    ''' the text being typed is not disturbed.
    ''' </summary>
    Public Sub CountryList_LoadComboBox_Filtered(combo As ComboBox, filter As String)

        Dim selStart As Integer = combo.SelectionStart
        Dim selLen As Integer = combo.SelectionLength
        filter = filter.ToLower

        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(CountryList) Then
            For Each item As CountryRec In CountryList
                If filter.Length = 0 Or item.name.ToLower.Contains(filter) Then combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
        combo.SelectionStart = selStart
        combo.SelectionLength = selLen

    End Sub

    ''' <summary>
    ''' Adds the cached MeridianRec objects in list order; with no list loaded the box is left
    ''' empty.
    ''' </summary>
    Public Sub MeridianList_LoadComboBox(combo As ComboBox)
        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(MeridianList) Then
            For Each item As MeridianRec In MeridianList
                combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
    End Sub

    ''' <summary>
    ''' With includeNull False, entries named "Null" are skipped, which removes the placeholder from
    ''' ReadEllipsoidList. By default the placeholder is shown first.
    ''' </summary>
    Public Sub EllipsoidList_LoadComboBox(combo As ComboBox, Optional includeNull As Boolean = True)
        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(EllipsoidList) Then
            For Each item As EllipsoidRec In EllipsoidList
                If item.name <> "Null" Or includeNull Then combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
    End Sub

    ''' <summary>
    ''' Adds the cached ProjectionRec objects; with no list loaded the box is left empty.
    ''' </summary>
    Public Sub ProjectionList_LoadComboBox(combo As ComboBox)
        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(ProjectionList) Then
            For Each item As ProjectionRec In ProjectionList
                combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills the box from a list the caller supplies, typically the result of
    ''' GetCountryRefSystemDataListByCountryID; a Nothing list leaves the box empty.
    ''' </summary>
    Public Sub RefSysList_LoadComboBox(combo As ComboBox, list As List(Of CountryRefSystemData))
        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(list) Then
            For Each item As CountryRefSystemData In list
                combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
    End Sub

    ''' <summary>
    ''' Matches against each record's ToString text (projection and datum, or the transformation
    ''' name), ignoring case, and keeps the caret and selection as the country filter does.
    ''' </summary>
    Public Sub RefSysList_LoadComboBox_Filtered(combo As ComboBox, list As List(Of CountryRefSystemData), filter As String)
        Dim selStart As Integer = combo.SelectionStart
        Dim selLen As Integer = combo.SelectionLength
        filter = filter.ToLower

        combo.BeginUpdate()
        combo.Items.Clear()
        If Not IsNothing(list) Then
            For Each item As CountryRefSystemData In list
                If filter.Length = 0 Or item.ToString.ToLower.Contains(filter) Then combo.Items.Add(item)
            Next
        End If
        combo.EndUpdate()
        combo.SelectionStart = selStart
        combo.SelectionLength = selLen
    End Sub

    ''' <summary>
    ''' Matches the country name exactly, ignoring case, and returns its idname, which is the table
    ''' name. It returns an empty string when nothing matches or the list is not loaded, and
    ''' GetCountryRefSystemDataListByCountryID answers that empty string with Nothing.
    ''' </summary>
    Public Function CountryList_CountryIDFromCountryName(name As String) As String
        If Not IsNothing(CountryList) Then
            For Each item As CountryRec In CountryList
                If String.Compare(item.name, name, True) = 0 Then Return item.idname
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Does not change the items: it puts the record's display text in the box. If that leaves no
    ''' item selected while items exist, it falls back to the first item.
    ''' </summary>
    Public Sub RefSysList_LoadComboBox(combo As ComboBox, rec As CountryRefSystemData)
        combo.Text = rec.ToString
        If combo.SelectedIndex < 0 AndAlso combo.Items.Count > 0 Then combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Opens the drop-down list while keeping what the user typed: the text and caret are captured
    ''' before DroppedDown is set and written back afterwards.
    ''' </summary>
    Public Sub DropItDown(combo As ComboBox)
        Dim selStart As Integer = combo.SelectionStart
        Dim selLen As Integer = combo.SelectionLength
        Dim txt As String = combo.Text

        combo.DroppedDown = True
        combo.Text = txt
        combo.SelectionStart = selStart
        combo.SelectionLength = selLen
    End Sub

End Module
