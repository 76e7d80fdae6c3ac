Imports System.Data.SQLite

Namespace Global.CubeADriver

    ''' <summary>
    ''' Tabella GPSCoordinate del database Cube-a: la misura GNSS di un punto, una riga per punto.
    ''' ID e' il GPSID della riga di Point.
    ''' </summary>
    Public Class Table_GPSCoordinate

        ' Colonne comuni a GPSCoordinate e GPSBackup (GPSBackup ne ha una riga per ogni epoca).
        Friend Const ColonneSQL As String =
            "(ID CHAR NOT NULL,Sub_Index INTEGER,Sub_Total INTEGER,RecordMode INTEGER," &
            "WGS84Latitude DOUBLE,WGS84Longitude DOUBLE,WGS84Altitude DOUBLE,Undulation DOUBLE," &
            "BaseChangeCorrect_Latitude DOUBLE,BaseChangeCorrect_Longitude DOUBLE,BaseChangeCorrect_Altitude DOUBLE," &
            "Satellite_Locked INTEGER,Satellite_Tracked INTEGER," &
            "HRMS DOUBLE,VRMS DOUBLE,PDOP DOUBLE,HDOP DOUBLE,VDOP DOUBLE,Pos_State CHAR," &
            "Pos_Type INTEGER,Pos_Delay DOUBLE," &
            "LocalDate CHAR,LocalTime CHAR,UTCDate CHAR,UTCTime CHAR," &
            "Velocity DOUBLE,Direction DOUBLE,DistancetoBase DOUBLE,InstrumentID CHAR," &
            "Antenna_MeasureMode INTEGER,Antenna_MeasureHeight DOUBLE,Antenna_AntennaHeight DOUBLE," &
            "Base_ID CHAR,Base_Latitude DOUBLE,Base_Longitude DOUBLE,Base_Altitude DOUBLE," &
            "CompensationType INTEGER,Pitch DOUBLE,Roll DOUBLE,Rot DOUBLE,GyroX DOUBLE,GyroY DOUBLE,GyroZ DOUBLE," &
            "MagneticX DOUBLE,MagneticY DOUBLE,MagneticZ DOUBLE,Magnetic2X DOUBLE,Magnetic2Y DOUBLE,Magnetic2Z DOUBLE," &
            "Yaw DOUBLE,Yaw2 DOUBLE,CorrectX DOUBLE,CorrectY DOUBLE,CorrectH DOUBLE," &
            "BaseChangeCorrect_CorrectX DOUBLE,BaseChangeCorrect_CorrectY DOUBLE,BaseChangeCorrect_CorrectH DOUBLE," &
            "HostIMEI CHAR);"

        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                Return "CREATE TABLE GPSCoordinate " & ColonneSQL
            End Get
        End Property

        Public Class ContentValues
            Public ID As String
            Public Satellite_Locked As Integer
            Public HRMS As Double
            Public VRMS As Double
            Public PDOP As Double
            Public HDOP As Double
            Public VDOP As Double
            Public Pos_State As String
            Public Antenna_MeasureHeight As Double
            Public CorrectX As Double
            Public CorrectY As Double
            Public CorrectH As Double

            ''' <summary>
            ''' Valori di un punto senza riga in GPSCoordinate: tutto a zero, stato vuoto.
            ''' </summary>
            Public Sub LoadDefaults(ByVal id As String)
                Me.ID = id
                Satellite_Locked = 0
                HRMS = 0 : VRMS = 0 : PDOP = 0 : HDOP = 0 : VDOP = 0
                Pos_State = ""
                Antenna_MeasureHeight = 0
                CorrectX = 0 : CorrectY = 0 : CorrectH = 0
            End Sub
        End Class

        ''' <summary>
        ''' Le righe di GPSCoordinate per ID; di un ID ripetuto vale la prima riga letta.
        ''' </summary>
        Public Function LoadAllGPSCoordinates(ByVal ordinati As Boolean, ByVal conn As SQLiteConnection) As IDictionary(Of String, ContentValues)
            Dim tab As New Dictionary(Of String, ContentValues)
            Using cmd As SQLiteCommand = conn.CreateCommand
                cmd.CommandText = "SELECT * FROM GPSCoordinate" & If(ordinati, " ORDER BY ID, Sub_Index", "") & ";"
                Using rd As SQLiteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim cv As New ContentValues
                        cv.ID = SQLiteUtils.LeggeStringa(rd, "ID")
                        cv.Satellite_Locked = CInt(SQLiteUtils.LeggeLong(rd, "Satellite_Locked"))
                        cv.HRMS = SQLiteUtils.LeggeDouble(rd, "HRMS")
                        cv.VRMS = SQLiteUtils.LeggeDouble(rd, "VRMS")
                        cv.PDOP = SQLiteUtils.LeggeDouble(rd, "PDOP")
                        cv.HDOP = SQLiteUtils.LeggeDouble(rd, "HDOP")
                        cv.VDOP = SQLiteUtils.LeggeDouble(rd, "VDOP")
                        cv.Pos_State = SQLiteUtils.LeggeStringa(rd, "Pos_State")
                        cv.Antenna_MeasureHeight = SQLiteUtils.LeggeDouble(rd, "Antenna_MeasureHeight")
                        cv.CorrectX = SQLiteUtils.LeggeDouble(rd, "CorrectX")
                        cv.CorrectY = SQLiteUtils.LeggeDouble(rd, "CorrectY")
                        cv.CorrectH = SQLiteUtils.LeggeDouble(rd, "CorrectH")
                        If Not tab.ContainsKey(cv.ID) Then tab.Add(cv.ID, cv)
                    End While
                End Using
            End Using
            Return tab
        End Function

    End Class

    ''' <summary>
    ''' Tabella GPSBackup: le epoche registrate di un punto GNSS, con le colonne di GPSCoordinate.
    ''' ID e' il GPSID del punto, Sub_Index il numero dell'epoca, Sub_Total il numero di epoche.
    ''' </summary>
    Public Class Table_GPSBackup

        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                Return "CREATE TABLE GPSBackup " & Table_GPSCoordinate.ColonneSQL
            End Get
        End Property

        Public Class ContentValues
            Public Sub_Index As Integer
            Public Sub_Total As Integer
            Public Base_ID As String = ""
            Public Base_Latitude As Double
            Public Base_Longitude As Double
            Public Base_Altitude As Double
            ' data e ora locali come sono scritte nel file (testo), quelle UTC come Date
            Public LocalDate As String = ""
            Public LocalTime As String = ""
            Public UTCDate As Date
            Public UTCTime As Date
        End Class

        ''' <summary>
        ''' Le epoche del punto GPSID per Sub_Index (ordinate per Sub_Index se richiesto).
        ''' </summary>
        Public Function LoadAllGPSBackups(ByVal gpsId As String, ByVal conn As SQLiteConnection, ByVal ordinati As Boolean) As IDictionary(Of String, ContentValues)
            Dim tab As New Dictionary(Of String, ContentValues)
            Using cmd As SQLiteCommand = conn.CreateCommand
                cmd.CommandText = "SELECT * FROM GPSBackup WHERE ID = @id" & If(ordinati, " ORDER BY Sub_Index", "") & ";"
                cmd.Parameters.AddWithValue("@id", gpsId)
                Using rd As SQLiteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim cv As New ContentValues
                        cv.Sub_Index = CInt(SQLiteUtils.LeggeLong(rd, "Sub_Index"))
                        cv.Sub_Total = CInt(SQLiteUtils.LeggeLong(rd, "Sub_Total"))
                        cv.Base_ID = SQLiteUtils.LeggeStringa(rd, "Base_ID")
                        cv.Base_Latitude = SQLiteUtils.LeggeDouble(rd, "Base_Latitude")
                        cv.Base_Longitude = SQLiteUtils.LeggeDouble(rd, "Base_Longitude")
                        cv.Base_Altitude = SQLiteUtils.LeggeDouble(rd, "Base_Altitude")
                        cv.LocalDate = SQLiteUtils.LeggeStringa(rd, "LocalDate")
                        cv.LocalTime = SQLiteUtils.LeggeStringa(rd, "LocalTime")
                        cv.UTCDate = SQLiteUtils.LeggeData(rd, "UTCDate")
                        cv.UTCTime = SQLiteUtils.LeggeData(rd, "UTCTime")
                        Dim chiave As String = cv.Sub_Index.ToString
                        If Not tab.ContainsKey(chiave) Then tab.Add(chiave, cv)
                    End While
                End Using
            End Using
            Return tab
        End Function

        ''' <summary>
        ''' Prima e ultima epoca (Sub_Index minimo e massimo) delle epoche lette; con una sola epoca
        ''' sono la stessa.
        ''' </summary>
        Public Sub ExtractFirstAndLastFromGPSBackupDictionary(ByVal backups As IDictionary(Of String, ContentValues), ByRef first As ContentValues, ByRef last As ContentValues)
            Dim primo As ContentValues = Nothing
            Dim ultimo As ContentValues = Nothing
            For Each cv As ContentValues In backups.Values
                If primo Is Nothing OrElse cv.Sub_Index < primo.Sub_Index Then primo = cv
                If ultimo Is Nothing OrElse cv.Sub_Index > ultimo.Sub_Index Then ultimo = cv
            Next
            If primo IsNot Nothing Then
                first = primo
                last = ultimo
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Tabella Covariance: la matrice di covarianza della posizione di un punto (ID = GPSID).
    ''' </summary>
    Public Class Table_Covariance
        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                Return "CREATE TABLE Covariance (ID CHAR NOT NULL,Covxx DOUBLE,Covxy DOUBLE,Covxz DOUBLE,Covyy DOUBLE,Covyz DOUBLE,Covzz DOUBLE);"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Tabella Stakeout: i punti da tracciare.
    ''' </summary>
    Public Class Table_Stakeout
        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                Return "CREATE TABLE Stakeout (ID INTEGER PRIMARY KEY,Name CHAR,Code CHAR,North DOUBLE,East DOUBLE,Height DOUBLE,DeleteSign INTEGER);"
            End Get
        End Property
    End Class

End Namespace
