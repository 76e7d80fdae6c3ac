Imports System.Data.SQLite

Namespace Global.CubeADriver

    ''' <summary>
    ''' Tabella Point del database Cube-a: un punto per riga. GPSID lega il punto alla sua riga di
    ''' GPSCoordinate (e alle epoche di GPSBackup e Covariance); DeleteSign 0 e' un punto valido.
    ''' </summary>
    Public Class Table_Point

        ''' <summary>
        ''' The schema has 23 columns, but ContentValues, LoadAllPoints and AddPoint cover only 15
        ''' of them (ID to HostIMEI). NetConvertType, the four distance columns, ElevMask, StartTime
        ''' and EndTime are left NULL by AddPoint and are not read by LoadAllPoints. Because ID is
        ''' declared INTEGER PRIMARY KEY, it is SQLite's rowid alias, so SQLite assigns it when an
        ''' insert omits it.
        ''' </summary>
        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                ' SQLite maps the declared type CHAR to TEXT affinity and DOUBLE to REAL affinity.
                Return "CREATE TABLE Point (ID INTEGER PRIMARY KEY,Name CHAR,Code CHAR,Latitude DOUBLE,Longitude DOUBLE,Altitude DOUBLE," &
                       "North DOUBLE,East DOUBLE,Height DOUBLE,CoordinateType INTEGER,PointType INTEGER,DeleteSign INTEGER," &
                       "GPSID CHAR,EntityID INTEGER,NetConvertType INTEGER,HostIMEI CHAR,TotalxyhDis DOUBLE," &
                       "LastxyhDis DOUBLE,TotalspaceDis DOUBLE,LastspaceDis DOUBLE,ElevMask DOUBLE,StartTime CHAR,EndTime CHAR);"
            End Get
        End Property

        ''' <summary>
        ''' Holds one Point row in memory, with one field for each mapped column of the same name.
        ''' </summary>
        Public Class ContentValues
            ''' <summary>
            ''' AddPoint writes an ID of 0 or more explicitly and leaves out any negative value. For
            ''' example, -1 lets SQLite choose the ID, while 0 is inserted as ID 0.
            ''' </summary>
            Public ID As Long
            Public Name As String
            Public Code As String
            Public Latitude As Double
            Public Longitude As Double
            Public Altitude As Double
            Public North As Double
            Public East As Double
            Public Height As Double
            Public CoordinateType As Integer
            Public PointType As Integer
            Public DeleteSign As Integer
            Public GPSID As String
            ''' <summary>
            ''' Long, to match the 64-bit INTEGER column; EntityID is read with LeggeLong.
            ''' </summary>
            Public EntityID As Long
            Public HostIMEI As String

            ''' <summary>
            ''' Valori di un punto nuovo; un ID minore di 0 lascia a SQLite la scelta dell'ID.
            ''' </summary>
            Public Sub LoadDefaults(ByVal id As Long)
                ' Strings become "" rather than Nothing, so a defaulted row stores empty text.
                ' Pass a negative id to get an SQLite-assigned ID, because 0 is treated as a real
                ' ID.
                Me.ID = id
                Name = "" : Code = ""
                Latitude = 0 : Longitude = 0 : Altitude = 0
                North = 0 : East = 0 : Height = 0
                CoordinateType = 0 : PointType = 0 : DeleteSign = 0
                GPSID = "" : EntityID = 0 : HostIMEI = ""
            End Sub
        End Class

        ''' <summary>
        ''' Tutte le righe di Point, anche quelle cancellate (DeleteSign lo dice al chiamante).
        ''' </summary>
        Public Function LoadAllPoints(ByVal ordinati As Boolean, ByVal conn As SQLiteConnection) As List(Of ContentValues)
            ' Unlike AddPoint, this is an instance method, so callers need a Table_Point object.
            ' If the table is empty, it returns an empty list.
            Dim lista As New List(Of ContentValues)
            Using cmd As SQLiteCommand = conn.CreateCommand
                ' The rows come back in ID order only when ordinati is True; otherwise the order
                ' is whatever SQLite returns.
                cmd.CommandText = "SELECT * FROM Point" & If(ordinati, " ORDER BY ID", "") & ";"
                ' The reader and the command are disposed before the list is returned. The
                ' connection is neither opened nor closed here, so the caller owns it.
                Using rd As SQLiteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim cv As New ContentValues
                        cv.ID = SQLiteUtils.LeggeLong(rd, "ID")
                        cv.Name = SQLiteUtils.LeggeStringa(rd, "Name")
                        cv.Code = SQLiteUtils.LeggeStringa(rd, "Code")
                        cv.Latitude = SQLiteUtils.LeggeDouble(rd, "Latitude")
                        cv.Longitude = SQLiteUtils.LeggeDouble(rd, "Longitude")
                        cv.Altitude = SQLiteUtils.LeggeDouble(rd, "Altitude")
                        cv.North = SQLiteUtils.LeggeDouble(rd, "North")
                        cv.East = SQLiteUtils.LeggeDouble(rd, "East")
                        cv.Height = SQLiteUtils.LeggeDouble(rd, "Height")
                        ' CInt raises an OverflowException if a stored value is outside the
                        ' Integer range.
                        cv.CoordinateType = CInt(SQLiteUtils.LeggeLong(rd, "CoordinateType"))
                        cv.PointType = CInt(SQLiteUtils.LeggeLong(rd, "PointType"))
                        cv.DeleteSign = CInt(SQLiteUtils.LeggeLong(rd, "DeleteSign"))
                        cv.GPSID = SQLiteUtils.LeggeStringa(rd, "GPSID")
                        cv.EntityID = SQLiteUtils.LeggeLong(rd, "EntityID")
                        cv.HostIMEI = SQLiteUtils.LeggeStringa(rd, "HostIMEI")
                        lista.Add(cv)
                    End While
                End Using
            End Using
            Return lista
        End Function

        ''' <summary>
        ''' Aggiunge una riga a Point con i valori dati.
        ''' </summary>
        Public Shared Sub AddPoint(ByVal valori As ContentValues, ByVal conn As SQLiteConnection)
            Using cmd As SQLiteCommand = conn.CreateCommand
                Dim colonne As String = "Name,Code,Latitude,Longitude,Altitude,North,East,Height,CoordinateType,PointType,DeleteSign,GPSID,EntityID,HostIMEI"
                Dim valoriSql As String = "@Name,@Code,@Latitude,@Longitude,@Altitude,@North,@East,@Height,@CoordinateType,@PointType,@DeleteSign,@GPSID,@EntityID,@HostIMEI"
                ' An ID of 0 or more is inserted explicitly. If that ID already exists, the
                ' primary key is violated and ExecuteNonQuery throws. With ID -1, both the column
                ' and the parameter are left out.
                If valori.ID >= 0 Then
                    colonne = "ID," & colonne
                    valoriSql = "@ID," & valoriSql
                    cmd.Parameters.AddWithValue("@ID", valori.ID)
                End If
                ' The SQL text is built only from the fixed column lists, and every value is
                ' passed as a parameter.
                cmd.CommandText = "INSERT INTO Point (" & colonne & ") VALUES (" & valoriSql & ");"
                ' If(..., "") stores a Nothing string as empty text instead of NULL.
                cmd.Parameters.AddWithValue("@Name", If(valori.Name, ""))
                cmd.Parameters.AddWithValue("@Code", If(valori.Code, ""))
                cmd.Parameters.AddWithValue("@Latitude", valori.Latitude)
                cmd.Parameters.AddWithValue("@Longitude", valori.Longitude)
                cmd.Parameters.AddWithValue("@Altitude", valori.Altitude)
                cmd.Parameters.AddWithValue("@North", valori.North)
                cmd.Parameters.AddWithValue("@East", valori.East)
                cmd.Parameters.AddWithValue("@Height", valori.Height)
                cmd.Parameters.AddWithValue("@CoordinateType", valori.CoordinateType)
                cmd.Parameters.AddWithValue("@PointType", valori.PointType)
                cmd.Parameters.AddWithValue("@DeleteSign", valori.DeleteSign)
                cmd.Parameters.AddWithValue("@GPSID", If(valori.GPSID, ""))
                cmd.Parameters.AddWithValue("@EntityID", valori.EntityID)
                cmd.Parameters.AddWithValue("@HostIMEI", If(valori.HostIMEI, ""))
                ' The ID that SQLite assigns is not returned, so a caller that passes a negative
                ' ID does not learn it from this method.
                cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
