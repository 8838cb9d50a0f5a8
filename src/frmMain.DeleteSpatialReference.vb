' Deletes one spatial reference record from the Access metadata database along with the child rows
' it points to, and checks whether an online linkage is already stored in the citation table.
' DeleteSRRecord first reads the key of each linked child row and only then deletes, because the
' SRGeneral and SRGCS rows that hold those keys are removed along the way and the keys could not
' be read afterwards. It depends on the form field DeleteSRID being set before it is called. Each
' method opens its own connection to the same database file inside a Using block, so calls do not
' share connection state.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two phases on one open connection: collect ids, then delete. An id of 0 means no
    ''' linked row, and it skips both the nested lookups and the delete for that table. For example,
    ''' if the SRGeneral row has GCSID 7 and a null GeodeticID, GeodeticID stays 0 so GeodeticModel
    ''' is left alone, while the five SRGCS lookups run against GCSID 7.
    ''' </summary>
    Private Sub DeleteSRRecord()
        Dim connString As String
        Dim DBComm As System.Data.OleDb.OleDbCommand
        Dim DBReader As System.Data.IDataReader
        Dim sql As String
        ' These Long locals start at 0, which the delete phase relies on: when GCSID is 0 the
        ' SRGCS lookups never run, so UTMID, UPSID, SPCSID, ARCCSID and EMID stay 0 and their
        ' deletes are skipped.
        Dim GCSID As Long, GeodeticID As Long, VertCSID As Long, SPCSID As Long, OMID As Long, UTMID As Long, UPSID As Long, ARCCSID As Long, EMID As Long
        Dim HasRecords As Boolean

        'This is the connection string used to connect to the Access database
        connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"

        ' The Using block closes the connection even if a statement throws, but no transaction is
        ' opened, so a failure partway through leaves the earlier deletes in place.
        Using conn As New System.Data.OleDb.OleDbConnection(connString)

            conn.Open()

            ' One command object is reused for every statement by swapping CommandText, so each
            ' reader has to be closed before the next ExecuteReader on the same command and
            ' connection.
            DBComm = New System.Data.OleDb.OleDbCommand()

            ' Only the first matching row is read. The IS NOT NULL filter keeps DBNull away from
            ' Convert.ToInt64, so a null column returns no row and the id falls back to 0.
            sql = "SELECT GCSID FROM SRGeneral WHERE SpatialReferenceID=" & DeleteSRID & " and GCSID IS NOT NULL;"
            DBComm.CommandText = sql
            DBComm.Connection = conn
            DBReader = DBComm.ExecuteReader()
            HasRecords = DBReader.Read()
            If HasRecords = True Then
                GCSID = Convert.ToInt64(DBReader(0))

            Else
                GCSID = 0

            End If
            DBReader.Close()

            sql = "SELECT GeodeticID FROM SRGeneral WHERE SpatialReferenceID=" & DeleteSRID & " and GeodeticID IS NOT NULL;"
            DBComm.CommandText = sql
            DBComm.Connection = conn
            DBReader = DBComm.ExecuteReader()
            HasRecords = DBReader.Read()
            If HasRecords = True Then
                GeodeticID = Convert.ToInt64(DBReader(0))

            Else
                GeodeticID = 0

            End If
            DBReader.Close()

            sql = "SELECT VertCSID FROM SRGeneral WHERE SpatialReferenceID=" & DeleteSRID & " and VertCSID IS NOT NULL;"
            DBComm.CommandText = sql
            DBComm.Connection = conn
            DBReader = DBComm.ExecuteReader()
            HasRecords = DBReader.Read()
            If HasRecords = True Then
                VertCSID = Convert.ToInt64(DBReader(0))

            Else
                VertCSID = 0

            End If
            DBReader.Close()

            ' All five keys below live on the GCS row, so they can only be looked up when a GCS is
            ' linked.
            If GCSID <> 0 Then

                sql = "SELECT UTMID FROM SRGCS WHERE GCSID=" & GCSID & " and UTMID IS NOT NULL;"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBReader = DBComm.ExecuteReader()
                HasRecords = DBReader.Read()
                If HasRecords = True Then
                    UTMID = Convert.ToInt64(DBReader(0))

                Else
                    UTMID = 0

                End If
                DBReader.Close()

                sql = "SELECT UPSID FROM SRGCS WHERE GCSID=" & GCSID & " and UPSID IS NOT NULL;"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBReader = DBComm.ExecuteReader()
                HasRecords = DBReader.Read()
                If HasRecords = True Then
                    UPSID = Convert.ToInt64(DBReader(0))

                Else
                    UPSID = 0

                End If
                DBReader.Close()

                sql = "SELECT SPCSID FROM SRGCS WHERE GCSID=" & GCSID & " and SPCSID IS NOT NULL;"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBReader = DBComm.ExecuteReader()
                HasRecords = DBReader.Read()
                If HasRecords = True Then
                    SPCSID = Convert.ToInt64(DBReader(0))

                Else
                    SPCSID = 0

                End If
                DBReader.Close()

                sql = "SELECT ARCCSID FROM SRGCS WHERE GCSID=" & GCSID & " and ARCCSID IS NOT NULL;"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBReader = DBComm.ExecuteReader()
                HasRecords = DBReader.Read()
                If HasRecords = True Then
                    ARCCSID = Convert.ToInt64(DBReader(0))

                Else
                    ARCCSID = 0

                End If
                DBReader.Close()

                sql = "SELECT EMID FROM SRGCS WHERE GCSID=" & GCSID & " and EMID IS NOT NULL;"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBReader = DBComm.ExecuteReader()
                HasRecords = DBReader.Read()
                If HasRecords = True Then
                    EMID = Convert.ToInt64(DBReader(0))

                Else
                    EMID = 0

                End If
                DBReader.Close()
            End If

            ' OMID sits two levels below SRGeneral, reached through the state plane row, so it
            ' must be read here before StatePlaneCS is deleted further down.
            If SPCSID <> 0 Then
                sql = "SELECT OMID FROM StatePlaneCS WHERE SPCSID=" & SPCSID & " and OMID IS NOT NULL;"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBReader = DBComm.ExecuteReader()
                HasRecords = DBReader.Read()
                If HasRecords = True Then
                    OMID = Convert.ToInt64(DBReader(0))

                Else
                    OMID = 0

                End If
                DBReader.Close()
            End If

            ' The parent row goes first. Every child id it referenced is already held in a local,
            ' so removing it loses nothing the later deletes need.
            sql = "DELETE FROM SRGeneral WHERE SpatialReferenceID=" & DeleteSRID & ";"
            DBComm.CommandText = sql
            DBComm.Connection = conn
            DBComm.ExecuteNonQuery()
            DBComm.Dispose()


            ' Each child delete below is guarded by its id being nonzero, so a spatial reference
            ' without that component issues no statement for that table.
            If GeodeticID <> 0 Then
                sql = "DELETE FROM GeodeticModel WHERE GeodeticID=" & GeodeticID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()
                DBComm.Dispose()

            End If

            If VertCSID <> 0 Then
                sql = "DELETE FROM SRVertCS WHERE VertCSID=" & VertCSID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()
                DBComm.Dispose()

            End If

            If GCSID <> 0 Then
                sql = "DELETE FROM SRGCS WHERE GCSID=" & GCSID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()
            End If

            If UTMID <> 0 Then
                sql = "DELETE FROM UniversalTranMercator WHERE UTMID=" & UTMID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()

            End If

            If UPSID <> 0 Then
                sql = "DELETE FROM UniversalPolarStereo WHERE UPSID=" & UPSID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()

            End If

            ' The ObliqueMercator delete is nested here because OMID can only be nonzero when
            ' SPCSID was nonzero and the lookup at the StatePlaneCS step ran.
            If SPCSID <> 0 Then
                sql = "DELETE FROM StatePlaneCS WHERE SPCSID=" & SPCSID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()

                If OMID <> 0 Then
                    sql = "DELETE FROM ObliqueMercator WHERE OMID=" & OMID & ";"
                    DBComm.CommandText = sql
                    DBComm.Connection = conn
                    DBComm.ExecuteNonQuery()
                End If
            End If

            If ARCCSID <> 0 Then
                sql = "DELETE FROM ARCCS WHERE ARCCSID=" & ARCCSID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()


            End If

            If EMID <> 0 Then
                sql = "DELETE FROM EncodingMEthod WHERE EMID=" & EMID & ";"
                DBComm.CommandText = sql
                DBComm.Connection = conn
                DBComm.ExecuteNonQuery()

            End If

        End Using

    End Sub
    ''' <summary>
    ''' Counts SupCitation rows whose onlineLinkages equals the given text exactly and returns True
    ''' when there is at least one. For example, two citations carrying the same link give a total
    ''' of 2, so the result is True.
    ''' </summary>
    Function OnlineLinkExists(ByVal Online As String) As Boolean
        Dim connString As String
        Dim DBComm As System.Data.OleDb.OleDbCommand
        Dim DBReader As System.Data.IDataReader
        Dim sql As String
        Dim HasRecords As Boolean

        Dim total As Integer = 0
        'This is the connection string used to connect to the Access database
        connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"

        Using conn As New System.Data.OleDb.OleDbConnection(connString)

            'establish connection
            conn.Open()

            DBComm = New System.Data.OleDb.OleDbCommand()
            sql = "SELECT Count(*) FROM SupCitation WHERE onlineLinkages = ?;"
            DBComm.CommandText = sql
            ' OleDb binds ? placeholders by position, so the parameter name has no effect. A
            ' Nothing argument is sent as an empty string, so it matches rows holding an empty
            ' string, not rows where the column is null.
            DBComm.Parameters.AddWithValue("?", If(Online, String.Empty))
            DBComm.Connection = conn

            DBReader = DBComm.ExecuteReader
            DBComm.Dispose()

            ' Count(*) without GROUP BY yields exactly one row, so the Else branch only guards
            ' against an empty reader.
            HasRecords = DBReader.Read()
            If HasRecords = True Then
                total = Convert.ToInt32(DBReader(0))
            Else
                total = 0
            End If
            DBReader.Close()


            ' Returning from inside the Using block still disposes the connection before control
            ' leaves the function.
            If total > 0 Then
                Return True
            Else
                Return False
            End If

        End Using

    End Function
End Class
