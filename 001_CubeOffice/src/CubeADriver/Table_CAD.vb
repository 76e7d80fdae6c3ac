Imports System.Data.SQLite

Namespace Global.CubeADriver

    ''' <summary>
    ''' Tabella CADLayers del database Cube-a: i layer delle entita' CAD.
    ''' </summary>
    Public Class Table_CADLayers

        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                ' This is only the schema. Of its columns, this class reads just ID and Name.
                Return "CREATE TABLE CADLayers (ID INTEGER PRIMARY KEY,Name CHAR,Visible INTEGER,Locked INTEGER,ColorID INTEGER,LnTypeID INTEGER,PtSymbolID INTEGER,Deleted INTEGER);"
            End Get
        End Property

        Public Class ContentValues
            Public ID As Integer
            Public Name As String = ""

            ''' <summary>
            ''' Resets a record to the given ID with an empty name.
            ''' </summary>
            Public Sub LoadDefaults(ByVal id As Integer)
                Me.ID = id
                Name = ""
            End Sub
        End Class

        ''' <summary>
        ''' I layer per ID.
        ''' </summary>
        Public Function LoadAllLayersKeyID(ByVal conn As SQLiteConnection) As IDictionary(Of Integer, ContentValues)
            Dim tab As New Dictionary(Of Integer, ContentValues)
            Using cmd As SQLiteCommand = conn.CreateCommand
                ' SELECT * is read by column name through SQLiteUtils, so column order does not
                ' matter and a missing column gives 0 or "".
                cmd.CommandText = "SELECT * FROM CADLayers;"
                Using rd As SQLiteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim cv As New ContentValues
                        ' The ID goes through LeggeDouble and rounding. A NULL ID becomes 0, and
                        ' CInt throws beyond the Integer range.
                        cv.ID = CInt(SQLiteUtils.LeggeLong(rd, "ID"))
                        cv.Name = SQLiteUtils.LeggeStringa(rd, "Name")
                        ' For a repeated ID the first row read is kept. Rows without an ID all
                        ' collapse onto key 0. Layers flagged Deleted are not filtered out.
                        If Not tab.ContainsKey(cv.ID) Then tab.Add(cv.ID, cv)
                    End While
                End Using
            End Using
            Return tab
        End Function

    End Class

    ''' <summary>
    ''' Tabella CADEntities: EntType 1 punto, 2 polilinea, 3 cerchio, 4 arco; EntMode 0 polilinea
    ''' simbolica, 1 polilinea continua.
    ''' </summary>
    Public Class Table_CADEntities

        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                ' The ParamS, ParamF, LineTypeID and PtSymbolID columns are part of the schema but
                ' are not read by GetValuesFromDB.
                Return "CREATE TABLE CADEntities (ID INTEGER PRIMARY KEY,EntType INTEGER,EntMode INTEGER,Name CHAR," &
                       "LayerID INTEGER,ColorID INTEGER,LineTypeID INTEGER,PtSymbolID INTEGER,Closed INTEGER," &
                       "Deleted INTEGER,ParamS1 CHAR,ParamS2 CHAR,ParamS3 CHAR,ParamS4 CHAR," &
                       "ParamF1 DOUBLE,ParamF2 DOUBLE,ParamF3 DOUBLE,ParamF4 DOUBLE);"
            End Get
        End Property

        Public Class ContentValues
            Public ID As Integer
            Public EntType As Integer
            Public EntMode As Integer
            Public Name As String = ""
            Public LayerID As Integer
            Public ColorID As Integer
            Public Closed As Boolean
            Public Deleted As Boolean
        End Class

        ''' <summary>
        ''' Per un lettore gia' aperto su una SELECT * di CADEntities.
        ''' </summary>
        Public Sub New(ByVal rd As SQLiteDataReader)
        End Sub

        ''' <summary>
        ''' I valori della riga corrente del lettore.
        ''' </summary>
        Public Function GetValuesFromDB(ByVal rd As SQLiteDataReader) As ContentValues
            ' Reads the reader's current row, so the caller must already have called Read and got
            ' True. The reader passed to the constructor is not used here.
            Dim cv As New ContentValues
            cv.ID = CInt(SQLiteUtils.LeggeLong(rd, "ID"))
            cv.EntType = CInt(SQLiteUtils.LeggeLong(rd, "EntType"))
            cv.EntMode = CInt(SQLiteUtils.LeggeLong(rd, "EntMode"))
            cv.Name = SQLiteUtils.LeggeStringa(rd, "Name")
            cv.LayerID = CInt(SQLiteUtils.LeggeLong(rd, "LayerID"))
            cv.ColorID = CInt(SQLiteUtils.LeggeLong(rd, "ColorID"))
            ' Any value that rounds to nonzero counts as True: 0.4 gives False, 0.6 gives True,
            ' and NULL gives False.
            cv.Closed = SQLiteUtils.LeggeLong(rd, "Closed") <> 0
            cv.Deleted = SQLiteUtils.LeggeLong(rd, "Deleted") <> 0
            Return cv
        End Function

    End Class

    ''' <summary>
    ''' Tabella CADEntityVertices: i vertici delle entita' (ParentEntID), nell'ordine di Ordering.
    ''' </summary>
    Public Class Table_CADEntityVertices

        Public Shared ReadOnly Property TableCreateSQL As String
            Get
                ' Of these columns, only Northing, Easting and Elevation are read into
                ' ContentValues.
                Return "CREATE TABLE CADEntityVertices (ID INTEGER PRIMARY KEY,ParentEntID INTEGER,PointID INTEGER,VtxType INTEGER," &
                       "Northing DOUBLE,Easting DOUBLE,Elevation DOUBLE,Ordering INTEGER,SymbolID INTEGER,Deleted INTEGER," &
                       "dvNorthing DOUBLE,dvEasting DOUBLE,dvElevation DOUBLE,dvFlags INTEGER,dvLSWeight DOUBLE);"
            End Get
        End Property

        Public Class ContentValues
            Public Northing As Double
            Public Easting As Double
            Public Elevation As Double
        End Class

        ''' <summary>
        ''' I vertici non cancellati dell'entita' idEntita, ordinati per Ordering se richiesto.
        ''' </summary>
        Public Function LoadAllCADVerticesForEntity(ByVal ordinati As Boolean, ByVal idEntita As Integer, ByVal conn As SQLiteConnection) As List(Of ContentValues)
            Dim lista As New List(Of ContentValues)
            Using cmd As SQLiteCommand = conn.CreateCommand
                ' IFNULL makes a NULL Deleted count as not deleted. Without ORDER BY, SQLite
                ' returns the rows in no guaranteed order, so pass ordinati for polyline order.
                cmd.CommandText = "SELECT * FROM CADEntityVertices WHERE ParentEntID = @id AND IFNULL(Deleted, 0) = 0" & If(ordinati, " ORDER BY Ordering", "") & ";"
                cmd.Parameters.AddWithValue("@id", idEntita)
                Using rd As SQLiteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim cv As New ContentValues
                        ' A NULL or missing coordinate reads as 0, so the vertex is placed at zero
                        ' rather than skipped.
                        cv.Northing = SQLiteUtils.LeggeDouble(rd, "Northing")
                        cv.Easting = SQLiteUtils.LeggeDouble(rd, "Easting")
                        cv.Elevation = SQLiteUtils.LeggeDouble(rd, "Elevation")
                        lista.Add(cv)
                    End While
                End Using
            End Using
            ' Returns an empty list when the entity has no undeleted vertices or the ID does not
            ' exist.
            Return lista
        End Function

    End Class

End Namespace
