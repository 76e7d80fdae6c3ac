Imports System.Data.SQLite
Imports System.IO
Imports Xunit
Imports CubeADriver

' Database del controller Cube-a (.pd): scritto con le tabelle come fa ExportGPS ("cubeaout"),
' riletto con le stesse letture di FrmImpCubeA.LeggeSQL.
Public Class CubeADatabaseTests

    Private Shared Sub Esegue(ByVal con As SQLiteConnection, ByVal sql As String, ParamArray valori As Object())
        Using cmd As SQLiteCommand = con.CreateCommand
            cmd.CommandText = sql
            For i As Integer = 0 To valori.Length - 1
                cmd.Parameters.AddWithValue("@p" & i.ToString, valori(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub IlDatabaseScrittoDalleTabelleSiRilegge()
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "cubea_" & Guid.NewGuid().ToString("N") & ".pd")
        ' Creates the empty database file, which the first connection opens and fills with the
        ' seven table definitions below.
        SQLiteConnection.CreateFile(nomeFile)
        Try
            Using con As New SQLiteConnection("Data Source=" & nomeFile & ";Version=3")
                con.Open()
                For Each sql As String In {Table_Point.TableCreateSQL, Table_GPSCoordinate.TableCreateSQL, Table_GPSBackup.TableCreateSQL,
                                           Table_Stakeout.TableCreateSQL, Table_CADLayers.TableCreateSQL, Table_CADEntities.TableCreateSQL,
                                           Table_CADEntityVertices.TableCreateSQL}
                    Esegue(con, sql)
                Next
                ' un punto topografico come in ExportGPS, un punto GNSS con la sua misura e due epoche
                Dim valori As New Table_Point.ContentValues
                ' LoadDefaults fills the fields that are not set afterwards, before AddPoint
                ' writes the row.
                valori.LoadDefaults(-1L)
                valori.Name = "P1" : valori.Code = "PICCH"
                valori.North = 5000100.25 : valori.East = 600200.5 : valori.Height = 12.75
                valori.PointType = 3
                Table_Point.AddPoint(valori, con)
                Dim gnss As New Table_Point.ContentValues
                ' The GNSS point's GPSID is the same key used by its GPSCoordinate row and both
                ' GPSBackup rows.
                gnss.LoadDefaults(7L)
                gnss.Name = "G1" : gnss.GPSID = "20240312_101500" : gnss.HostIMEI = "RX1" : gnss.EntityID = 4
                gnss.Latitude = 45.5 : gnss.Longitude = 9.25 : gnss.Altitude = 130.5
                Table_Point.AddPoint(gnss, con)
                Esegue(con, "INSERT INTO GPSCoordinate (ID, Sub_Total, Satellite_Locked, HRMS, VRMS, Pos_State, Antenna_MeasureHeight, CorrectH) VALUES (@p0, 2, 14, 0.008, 0.015, @p1, 1.8, 0.1)", "20240312_101500", "Fixed")
                ' The epoch with Sub_Index 2 is inserted before Sub_Index 1. The first and last
                ' epochs read later must therefore follow Sub_Index, not insert order.
                Esegue(con, "INSERT INTO GPSBackup (ID, Sub_Index, Sub_Total, Base_ID, Base_Latitude, UTCDate, UTCTime, LocalDate, LocalTime) VALUES (@p0, 2, 2, 'B1', 45.4, '2024-03-12', '10:15:07', '2024-03-12', '11:15:07')", "20240312_101500")
                Esegue(con, "INSERT INTO GPSBackup (ID, Sub_Index, Sub_Total, Base_ID, Base_Latitude, UTCDate, UTCTime, LocalDate, LocalTime) VALUES (@p0, 1, 2, 'B1', 45.4, '2024-03-12', '10:15:00', '2024-03-12', '11:15:00')", "20240312_101500")
                ' una polilinea con i vertici scritti in ordine inverso e uno cancellato
                Esegue(con, "INSERT INTO CADLayers (ID, Name, Visible, Locked, ColorID, LnTypeID, PtSymbolID, Deleted) VALUES (1, @p0, 1, 0, 7, 0, 0, 0)", "Strade")
                Esegue(con, "INSERT INTO CADEntities (ID, EntType, EntMode, Name, LayerID, ColorID, Closed, Deleted) VALUES (1, 2, 1, @p0, 1, 3, 0, 0)", "bordo")
                ' The rows are written with Ordering 1 and then 0, and the row with Ordering 2 is
                ' marked Deleted. The Eastings expected later, 11 then 21, need the reader to sort
                ' by Ordering and skip the deleted vertex.
                Esegue(con, "INSERT INTO CADEntityVertices (ID, ParentEntID, Northing, Easting, Elevation, Ordering, Deleted) VALUES (1, 1, 20, 21, 22, 1, 0), (2, 1, 10, 11, 12, 0, 0), (3, 1, 99, 99, 99, 2, 1)")
            End Using

            ' A second connection, opened after the first is disposed, reads back only what was
            ' actually stored in the file.
            Using dbconn As New SQLiteConnection("Data Source=" & nomeFile & ";Version=3")
                dbconn.Open()
                Dim data As List(Of Table_Point.ContentValues) = New Table_Point().LoadAllPoints(False, dbconn)
                Assert.Equal(2, data.Count)
                Assert.Equal({"P1", "G1"}, data.Select(Function(p) p.Name).ToArray)
                Assert.Equal(1L, data(0).ID)
                Assert.Equal(0, data(0).DeleteSign)
                Assert.Equal(5000100.25, data(0).North)
                Assert.Equal(600200.5, data(0).East)
                Assert.Equal(12.75, data(0).Height)
                Assert.Equal("RX1", data(1).HostIMEI)
                Assert.Equal(4L, data(1).EntityID)

                ' il punto GNSS trova la sua misura per GPSID; quello topografico no
                Dim GPSData = New Table_GPSCoordinate().LoadAllGPSCoordinates(False, dbconn)
                ' The topographic point's GPSID matches no measurement key, so only the GNSS point
                ' finds a GPSCoordinate row.
                Assert.False(GPSData.ContainsKey(data(0).GPSID))
                Dim gpsRec As Table_GPSCoordinate.ContentValues = GPSData(data(1).GPSID)
                Assert.Equal("Fixed", gpsRec.Pos_State)
                Assert.Equal(14, gpsRec.Satellite_Locked)
                Assert.Equal(1.8, gpsRec.Antenna_MeasureHeight)

                Dim tGPSBackup As New Table_GPSBackup
                Dim backups = tGPSBackup.LoadAllGPSBackups(data(1).GPSID, dbconn, True)
                Dim primo As New Table_GPSBackup.ContentValues, ultimo As New Table_GPSBackup.ContentValues
                ' Fills primo and ultimo from the backups. primo is the 10:15:00 epoch, with
                ' seconds 0, and ultimo is 10:15:07, with seconds 7 and local time 11:15:07.
                tGPSBackup.ExtractFirstAndLastFromGPSBackupDictionary(backups, primo, ultimo)
                Assert.Equal(2, primo.Sub_Total)
                Assert.Equal("B1", primo.Base_ID)
                Assert.Equal(New Date(2024, 3, 12), primo.UTCDate)
                Assert.Equal(0, primo.UTCTime.Second)
                Assert.Equal(7, ultimo.UTCTime.Second)
                Assert.Equal("11:15:07", ultimo.LocalTime)

                ' tabelle CAD presenti, Covariance no
                Assert.True(SQLiteUtils.CheckIfCADTablesExist(dbconn))
                Assert.False(SQLiteUtils.CheckIfCovarianceTablesExist(dbconn))
                Dim cadlayers = New Table_CADLayers().LoadAllLayersKeyID(dbconn)
                Using cmd As SQLiteCommand = dbconn.CreateCommand
                    cmd.CommandText = "Select * FROM CADEntities;"
                    Using rd As SQLiteDataReader = cmd.ExecuteReader()
                        ' The table object is built on the open reader. GetValuesFromDB then reads
                        ' the row that Read has just moved to.
                        Dim tEnt As New Table_CADEntities(rd)
                        Assert.True(rd.Read())
                        Dim cv = tEnt.GetValuesFromDB(rd)
                        Assert.Equal(2, cv.EntType)
                        Assert.Equal(1, cv.EntMode)
                        Assert.False(cv.Deleted)
                        ' The layers are keyed by ID, so the entity's LayerID of 1 finds the layer
                        ' named Strade.
                        Assert.Equal("Strade", cadlayers(cv.LayerID).Name)
                        Dim vt = New Table_CADEntityVertices().LoadAllCADVerticesForEntity(True, cv.ID, dbconn)
                        Assert.Equal({11.0, 21.0}, vt.Select(Function(v) v.Easting).ToArray)
                    End Using
                End Using
            End Using
        Finally
            ' Pooled connections are released first, so none still holds the file when File.Delete
            ' runs.
            SQLiteConnection.ClearAllPools()
            File.Delete(nomeFile)
        End Try
    End Sub

End Class
