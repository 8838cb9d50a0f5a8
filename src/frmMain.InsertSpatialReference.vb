' Saves one spatial reference description into the Jet database MetadataSpatialGDB.mdb as a chain
' of linked rows, reading every value from the keyed collection spref, and can reset that database
' from a blank copy. SR_General drives the chain: it writes the geodetic model and vertical system
' rows, picks a grid system writer from the map projection name, then writes the SRGeneral row
' that points at all of them and leaves its key in Referencekey. Each grid system writer stores
' its own row, calls EncodingMethod, then writes an SRGCS row, handing keys on through the shared
' fields EncodingKey and GCSKey. So EncodingMethod must finish before SRGCS is written, and SRGCS
' before SRGeneral. Every new key is read back as the table's maximum ID right after its insert,
' and TestingAttributes turns non-numeric entries into 0 so the numeric conversions in the writers
' get a number for the keys it checks.
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections
Imports System.Diagnostics
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "SR Tables"

#Region "General SR Table"
	''' <summary>
	''' Builds the full row chain for one spatial reference and stores the new SRGeneral key in
	''' Referencekey. Its own statements share one connection, while the branch writers it calls
	''' open their own connections to the same file and set GCSKey, which this method reads
	''' afterwards. No transaction wraps the inserts, so an exception such as a failed CDbl leaves
	''' the rows already written in place and propagates after the Finally disposes the connection.
	''' </summary>
	Private Sub SR_General()
		Dim cmdText As String
		Dim cmdText2 As String
		Dim cnText As String
		' The ? placeholders are positional under OleDb: values bind in the order AddWithValue
		' adds them and the "?" names are ignored, so every parameter list below must keep the
		' column order of its INSERT.
		cmdText = "INSERT INTO GeodeticModel (HorizDatumName, EllipsoidName,"
		cmdText = cmdText & " Semi_MajorAxis, FlatteningRatio) "
		cmdText = cmdText & " VALUES (?, ?, ?, ?)"

        ' Eight placeholders for eight columns; the eight AddWithValue calls further down must
        ' follow this same altitude-then-depth order.
        cmdText2 = "INSERT INTO SRVertCS (AltitudeDatum, AltitudeRes, "
        cmdText2 = cmdText2 & "AltitudeUnit, AltitudeEncode, DepthDatum, DepthRes, "
        cmdText2 = cmdText2 & "DepthUnits, DepthEncode) "
        cmdText2 = cmdText2 & " VALUES (?, ?, ?, ?, ?, ?, ?, ?)"

        ' |DataDirectory| is expanded from the AppDomain's DataDirectory setting, the folder
        ' btnResetDatabase_Click copies into; each method in this file repeats this string, so a
        ' change of database file must be made in every one.
        cnText = "Provider=Microsoft.Jet.OLEDB.4.0" & _
        ";Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"
        Dim MyConnection As New OleDbConnection(cnText)
        Try

            Dim strSQL As String
            Dim EllipseID As Integer
            Dim VertCSKey As Integer
            Dim dr As IDataReader
            Dim cmd As OleDbCommand

            MyConnection.Open()
            cmd = New OleDbCommand
            strSQL = ""
            cmd.CommandText = cmdText
            cmd.Connection = MyConnection
            cmd.Parameters.AddWithValue("?", spref("horizdn").ToString)
            cmd.Parameters.AddWithValue("?", spref("ellips").ToString)
            ' CDbl throws on text that is not a number; TestingAttributes sets semiaxis and
            ' denflat to 0 in that case, e.g. "abc" becomes 0, ToString gives "0" and CDbl yields
            ' 0.0.
            cmd.Parameters.AddWithValue("?", CDbl(spref("semiaxis").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("denflat").ToString))
            cmd.ExecuteNonQuery()
            ' Clearing empties the parameter list so the reused command starts the next statement,
            ' which has no placeholders, with nothing bound.
            cmd.Parameters.Clear()
            'SQL commandString is to find the max ID, which is the record most recently entered
            Dim sql3 As String = "SELECT Max(GeodeticID) " & _
                "FROM GeodeticModel;"

            ' Taking Max(GeodeticID) as the new row's key relies on that row holding the highest
            ' GeodeticID and on no other insert into GeodeticModel happening between the two
            ' statements.
            cmd.CommandText = sql3
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader

            cmd.Dispose()

            'Gets the primary key value created automatically by the database for the newly created record
            If dr.Read() Then
                ' If Read returns no row, EllipseID keeps its default 0, and that 0 is what
                ' SRGeneral later receives as GeodeticID.
                EllipseID = Convert.ToInt32(dr(0))
            End If
            'must have the datareader closed to work with the database
            dr.Close()

			' The reader was closed just above, so the same command object and connection can now
			' run the vertical system insert.
			cmd.CommandText = cmdText2
			cmd.Connection = MyConnection
			cmd.Parameters.AddWithValue("?", spref("altdatum").ToString)
			' Only alters and depthres go through CDbl; the other six values are stored as the
			' text they hold.
			cmd.Parameters.AddWithValue("?", CDbl(spref("alters").ToString))
			cmd.Parameters.AddWithValue("?", spref("altunits").ToString)
			cmd.Parameters.AddWithValue("?", spref("altenc").ToString)
			cmd.Parameters.AddWithValue("?", spref("depthdn").ToString)
			cmd.Parameters.AddWithValue("?", CDbl(spref("depthres").ToString))
			cmd.Parameters.AddWithValue("?", spref("depthdu").ToString)
			cmd.Parameters.AddWithValue("?", spref("depthen").ToString)
			cmd.ExecuteNonQuery()
			cmd.Parameters.Clear()

            'SQL commandString is to find the max ID, which is the record most recently entered
            cmd.CommandText = "SELECT Max(VertCSID) " & _
            "FROM SRVertCS;"

            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader

            cmd.Dispose()

            'Gets the primary key value created automatically by the database for the newly created record
            If dr.Read() Then
                ' VertCSKey is kept until the final SRGeneral insert, where it becomes the
                ' VertCSID column.
                VertCSKey = Convert.ToInt32(dr(0))
            End If
            'must have the datareader closed to work with the database
            dr.Close()
            ' Exactly one branch runs. The first four each write a grid system row, an encoding
            ' row and an SRGCS row and set GCSKey; Equirectangular and Azimuthal Equidistant both
            ' go to ARCSS, and any other name falls to the Else branch, which writes an SRGCS row
            ' with no grid system link.
            If spref("mapprojn").ToString = "Transverse Mercator" Then
                UniversalTranMercator()
            ElseIf spref("mapprojn").ToString = "Oblique Mercator" Then
                stateplaneCS()
            ElseIf spref("mapprojn").ToString = "Polar Stereographic" Then
                UniversalPolarStereo()
            ElseIf spref("mapprojn").ToString = "Equirectangular" Or spref("mapprojn").ToString = _
                "Azimuthal Equidistant" Then
                ARCSS()
            Else
                ' EncodingMethod runs first because the SRGCS insert below binds the EncodingKey
                ' it leaves behind as EMID.
                EncodingMethod()


                ' cmdText is reused here; this SRGCS row fills only three columns, leaving out the
                ' UTMID, SPCSID, UPSID and ARCCSID links the other branches set.
                cmdText = "INSERT INTO SRGCS (GCSName, OtherGSDef, EMID) " & _
                " VALUES (?, ?, ?)"


                cmd.CommandText = cmdText
                cmd.Connection = MyConnection
                cmd.Parameters.AddWithValue("?", spref("gridsysn").ToString)
                cmd.Parameters.AddWithValue("?", spref("othergrd").ToString)
                cmd.Parameters.AddWithValue("?", EncodingKey)
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()
                cmd.CommandText = "SELECT Max(GCSID) " & _
                    "FROM SRGCS;"

                cmd.Connection = MyConnection
                dr = cmd.ExecuteReader

                cmd.Dispose()
                If dr.Read() Then
                    ' This branch sets GCSKey itself, matching what each branch writer does before
                    ' SRGeneral is written.
                    GCSKey = Convert.ToInt32(dr(0))
                End If
                dr.Close()
            End If

                ' Reached after every branch, so GCSKey holds the SRGCS key written by whichever
                ' branch just ran.
                Dim cmdtext4 As String
                cmdtext4 = "INSERT INTO SRGeneral (ProjCoorSysName, GeoCoorSysName,"
                cmdtext4 = cmdtext4 & " MapProjName, GCSID, PCEncodingMethod, Abscissa_Res,"
                cmdtext4 = cmdtext4 & " Ordinate_Res, Planar_Units, GeodeticID, VertCSID) "
                cmdtext4 = cmdtext4 & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                cmd.CommandText = cmdtext4
                cmd.Connection = MyConnection
                ' Ten values bind by position: for example the fourth, GCSKey, lands in GCSID, the
                ' ninth, EllipseID, in GeodeticID and the tenth, VertCSKey, in VertCSID.
                cmd.Parameters.AddWithValue("?", spref("projcsn").ToString)
                cmd.Parameters.AddWithValue("?", spref("geogcsn").ToString)
                cmd.Parameters.AddWithValue("?", spref("mapprojn").ToString)
                cmd.Parameters.AddWithValue("?", GCSKey)
                cmd.Parameters.AddWithValue("?", spref("plance").ToString)
                cmd.Parameters.AddWithValue("?", CDbl(spref("absres").ToString))
                cmd.Parameters.AddWithValue("?", CDbl(spref("orders").ToString))
                cmd.Parameters.AddWithValue("?", spref("plandu").ToString)
                cmd.Parameters.AddWithValue("?", EllipseID)
                cmd.Parameters.AddWithValue("?", VertCSKey)
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()

                'SQL commandString is to find the max ID, which is the record most recently entered
                cmd.CommandText = "SELECT Max(SpatialReferenceID) " & _
                "FROM SRGeneral;"

                cmd.Connection = MyConnection
                dr = cmd.ExecuteReader

                cmd.Dispose()

                'Gets the primary key value created automatically by the database for the newly created record
                If dr.Read() Then
                    ' The key is kept in the shared Referencekey field because SR_General is a Sub
                    ' and returns nothing.
                    Referencekey = Convert.ToInt32(dr(0))
                End If
                'must have the datareader closed to work with the database
                dr.Close()

			Finally
            ' Dispose closes the connection whether the steps above finished or threw.
            If (Not (MyConnection) Is Nothing) Then
                MyConnection.Dispose()
            End If
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' Writes the six projection parameters to EncodingMethod on its own connection and leaves the
    ''' new EMID in the shared EncodingKey field. Every grid system writer calls it while its own
    ''' connection to the same file is still open, then binds EncodingKey as EMID in its SRGCS
    ''' insert, so this row exists before the SRGCS row that points at it.
    ''' </summary>
    Private Sub EncodingMethod()
        Dim strSQL As String
        strSQL = ""
        Dim cnText As String
        Dim cmdtext As String
        cnText = "Provider=Microsoft.Jet.OLEDB.4.0" & _
        ";Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"
        Dim MyConnection As New OleDbConnection(cnText)
        Try
            MyConnection.Open()
            Dim dr As IDataReader
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand
            cmdtext = "INSERT INTO EncodingMethod (StandardParallel, LongitudeCentMer, LatitudeProjOrig, ScaleFactorCentMer, FalseEasting, FalseNorthing)" & _
            "  VALUES (?, ?, ?, ?, ?, ?)"

            cmd.CommandText = cmdtext
            cmd.Connection = MyConnection
            ' All six values go through CDbl, and TestingAttributes replaces each of these six
            ' keys with 0 when it is not numeric.
            cmd.Parameters.AddWithValue("?", CDbl(spref("stdparll").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("longcm").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("latprjo").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("sfctrmer").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("feast").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("fnorth").ToString))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            strSQL = "SELECT Max(EMID) " & "FROM EncodingMethod;"

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader

            cmd.Dispose()

            'Gets the primary key value created automatically by the database for the newly created record
            If dr.Read() Then
                ' Convert.ToString is used here where the other keys use Convert.ToInt32; callers
                ' bind whatever EncodingKey holds as the EMID value.
                EncodingKey = Convert.ToString(dr(0))
            End If
            dr.Close()
        Finally
            If (Not (MyConnection) Is Nothing) Then
                MyConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Transverse Mercator case: stores the UTM zone, then the encoding parameters
    ''' through EncodingMethod, then an SRGCS row linked to both by UTMID and EMID, and leaves the
    ''' new GCSID in GCSKey for SR_General.
    ''' </summary>
    Private Sub UniversalTranMercator()
        Dim strSQL As String
        strSQL = ""
        Dim cnText As String
        cnText = "Provider=Microsoft.Jet.OLEDB.4.0" & _
        ";Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"
        Dim MyConnection As New OleDbConnection(cnText)
        Try
            MyConnection.Open()
            Dim dr As IDataReader
            Dim cmd As OleDbCommand
            Dim UTMKey As Integer

            cmd = New OleDbCommand
            strSQL = "INSERT INTO UniversalTranMercator (UTMZoneNumber) " & _
            " VALUES (?)"

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            ' CInt rounds halves to even, so "12.5" gives 12 and "13.5" gives 14; text that
            ' TestingAttributes found non-numeric arrives here as "0".
            cmd.Parameters.AddWithValue("?", CInt(spref("utmzone").ToString))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            strSQL = "SELECT Max(UTMID) " & _
                "FROM UniversalTranMercator;"

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader

            'Gets the primary key value created automatically by the database for the newly created record
            If dr.Read() Then
                ' UTMKey is local and stays 0 if no row is read; it is used only in the SRGCS
                ' insert below.
                UTMKey = Convert.ToInt32(dr(0))
            End If
            dr.Close()

            ' Must run before the SRGCS insert below, which binds the EncodingKey it sets; it
            ' opens a second connection while this one stays open.
            EncodingMethod()

            strSQL = "INSERT INTO SRGCS (GCSName, UTMID, OtherGSDef, EMID) " & _
            " VALUES (?, ?, ?, ?)"
            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            cmd.Parameters.AddWithValue("?", spref("gridsysn").ToString)
            ' The order GCSName, UTMID, OtherGSDef, EMID must match the column list of this
            ' INSERT.
            cmd.Parameters.AddWithValue("?", UTMKey)
            cmd.Parameters.AddWithValue("?", spref("othergrd").ToString)
            cmd.Parameters.AddWithValue("?", EncodingKey)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            strSQL = "SELECT Max(GCSID) " & _
                "FROM SRGCS;"

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                GCSKey = Convert.ToInt32(dr(0))
            End If
            dr.Close()
        Finally
            If (Not (MyConnection) Is Nothing) Then
                MyConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Oblique Mercator case as a two-level chain: an ObliqueMercator row, then a
    ''' StatePlaneCS row that points at it through OMID together with the zone text, then
    ''' EncodingMethod and an SRGCS row linked by SPCSID and EMID. GCSKey receives the new GCSID.
    ''' </summary>
    Private Sub stateplaneCS()
        Dim strSQL As String
        strSQL = ""
        Dim cnText As String
        cnText = "Provider=Microsoft.Jet.OLEDB.4.0" & _
        ";Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"
        Dim MyConnection As New OleDbConnection(cnText)
        Try
            MyConnection.Open()
            Dim dr As IDataReader
            Dim cmd As OleDbCommand
            Dim cmdText As String
            Dim OMID As Integer
            Dim SPCSID As Integer
            cmd = New OleDbCommand
            cmdText = "INSERT INTO ObliqueMercator (ScaleFactorCentLine, AzimuthalAngle, AzimuthPtLong,ObliqueLineLatitude, ObliqueLineLongitude) " & _
            " VALUES (?, ?, ?, ?, ?)"

            ' The query text is prepared before the insert but run only after it, so Max still
            ' sees the new row.
            strSQL = "SELECT Max(OMID) " & _
                "FROM ObliqueMercator;"

            'non select command
            cmd.CommandText = cmdText
            cmd.Connection = MyConnection
            ' All five go through CDbl; TestingAttributes zeroes each of these keys when it is not
            ' numeric.
            cmd.Parameters.AddWithValue("?", CDbl(spref("sfctrlin").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("azimangl").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("azimptl").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("obqllat").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("obqllong").ToString))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                OMID = Convert.ToInt32(dr(0))
            End If
            dr.Close()

            Dim sqlstring4 As String
            sqlstring4 = "INSERT INTO StatePlaneCS (OMID, ZoneIdentifier) " & _
            " VALUES (?, ?)"
            strSQL = "SELECT Max(SPCSID)" & _
                 "FROM StatePlaneCS;"

            cmd.CommandText = sqlstring4
            cmd.Connection = MyConnection
            ' OMID has to be read first because the StatePlaneCS row refers to it; spcszone is
            ' stored as text without conversion.
            cmd.Parameters.AddWithValue("?", OMID)
            cmd.Parameters.AddWithValue("?", spref("spcszone").ToString)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                SPCSID = Convert.ToInt32(dr(0))
            End If
            dr.Close()

            ' Called after the state plane rows and before SRGCS, whose insert binds the
            ' EncodingKey set here.
            EncodingMethod()
            Dim cmdtext3 As String
            cmdtext3 = "INSERT INTO SRGCS (GCSName, SPCSID, OtherGSDef, EMID) " & _
                    " VALUES (?, ?, ?, ?)"
            strSQL = "SELECT Max(GCSID) " & _
                "FROM SRGCS;"

            'non select command
            cmd.CommandText = cmdtext3
            cmd.Connection = MyConnection
            cmd.Parameters.AddWithValue("?", spref("gridsysn").ToString)
            cmd.Parameters.AddWithValue("?", SPCSID)
            cmd.Parameters.AddWithValue("?", spref("othergrd").ToString)
            cmd.Parameters.AddWithValue("?", EncodingKey)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                GCSKey = Convert.ToInt32(dr(0))
            End If
            dr.Close()
        Finally
            If (Not (MyConnection) Is Nothing) Then
                MyConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Polar Stereographic case: stores the straight vertical longitude, the scale
    ''' factor and the zone text, then an encoding row and an SRGCS row linked by UPSID and EMID,
    ''' and sets GCSKey.
    ''' </summary>
    Private Sub UniversalPolarStereo()
        Dim strSQL As String
        strSQL = ""
        Dim cnText As String
        cnText = "Provider=Microsoft.Jet.OLEDB.4.0" & _
        ";Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"
        Dim MyConnection As New OleDbConnection(cnText)
        Try
            MyConnection.Open()
            Dim dr As IDataReader
            Dim cmd As OleDbCommand
            Dim UPSID As Integer
            cmd = New OleDbCommand
            strSQL = "INSERT INTO UniversalPolarStereo (straightVerLongPole, ScaleFactorProjOrg, ZoneIdentifier) " & _
            " VALUES (?, ?, ?)"


            'non select command
            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            cmd.Parameters.AddWithValue("?", CDbl(spref("svlong").ToString))
            cmd.Parameters.AddWithValue("?", CDbl(spref("sfprjorg").ToString))
            ' upszone is stored as text, while the two values above go through CDbl.
            cmd.Parameters.AddWithValue("?", spref("upszone").ToString)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            strSQL = "SELECT Max(UPSID) " & _
                "FROM UniversalPolarStereo;"


            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                UPSID = Convert.ToInt32(dr(0))
            End If
            dr.Close()

            ' Same order rule as the other writers: EncodingKey must be set before the SRGCS
            ' insert below binds it.
            EncodingMethod()


            strSQL = "INSERT INTO SRGCS (GcSName, UPSID, OtherGSDef, EMID) " & _
            " VALUES (?, ?, ?, ?)"

            'non select command
            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            cmd.Parameters.AddWithValue("?", spref("gridsysn").ToString)
            cmd.Parameters.AddWithValue("?", UPSID)
            cmd.Parameters.AddWithValue("?", spref("othergrd").ToString)
            cmd.Parameters.AddWithValue("?", EncodingKey)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            strSQL = "SELECT Max(GCSID) " & _
                "FROM SRGCS;"

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                GCSKey = Convert.ToInt32(dr(0))
            End If
            dr.Close()
        Finally
            If (Not (MyConnection) Is Nothing) Then
                MyConnection.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Handles both Equirectangular and Azimuthal Equidistant: stores the zone number in ARCCS,
    ''' then an encoding row and an SRGCS row linked by ARCCSID and EMID, and sets GCSKey. The local
    ''' ARCSSID holds the ARCCSID value read back from ARCCS.
    ''' </summary>
    Private Sub ARCSS()
        Dim ARCSSID As Integer
        Dim strSQL As String
        strSQL = ""
        Dim cnText As String
        cnText = "Provider=Microsoft.Jet.OLEDB.4.0" & _
        ";Data Source=|DataDirectory|\MetadataSpatialGDB.mdb"
        Dim MyConnection As New OleDbConnection(cnText)
        Try
            MyConnection.Open()
            Dim dr As IDataReader
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand
            Dim cmdText As String
            cmdText = "INSERT INTO ARCCS (ZoneIdentifier) " & _
            " VALUES (?)"
            strSQL = "SELECT Max(ARCCSID) " & _
                "FROM ARCCS;"

            'non select command
            cmd.CommandText = cmdText
            cmd.Connection = MyConnection
            ' CInt here rounds like utmzone does, e.g. "7.5" gives 8; a non-numeric arczone has
            ' already been set to 0 by TestingAttributes.
            cmd.Parameters.AddWithValue("?", CInt(spref("arczone").ToString))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                ARCSSID = Convert.ToInt32(dr(0))
            End If
            dr.Close()

            EncodingMethod()

            strSQL = "INSERT INTO SRGCS (GcSName, ARCCSID, OtherGSDef, EMID) " & _
                       " VALUES (?, ?, ?, ?)"

            'non select command
            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            cmd.Parameters.AddWithValue("?", spref("gridsysn").ToString)
            cmd.Parameters.AddWithValue("?", ARCSSID)
            cmd.Parameters.AddWithValue("?", spref("othergrd").ToString)
            cmd.Parameters.AddWithValue("?", EncodingKey)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            strSQL = "SELECT Max(GCSID) " & _
                "FROM SRGCS;"

            cmd.CommandText = strSQL
            cmd.Connection = MyConnection
            dr = cmd.ExecuteReader
            If dr.Read() Then
                GCSKey = Convert.ToInt32(dr(0))
            End If
            dr.Close()
        Finally
            If (Not (MyConnection) Is Nothing) Then
                MyConnection.Dispose()
            End If
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Replaces each checked entry that IsNumeric rejects with the number 0, and leaves numeric
    ''' entries unchanged. It covers bounding values in Information, two values in distinfo, one in
    ''' Dataqual and the spref values that the writers above pass through CDbl or CInt, whose
    ''' ToString then gives "0". spref values the writers store as text, such as datum names and the
    ''' state plane and polar zone text, are not checked.
    ''' </summary>
    Private Sub TestingAttributes()
        Dim bool As Boolean

        ' IsNumeric accepts numbers and numeric text such as "12.5"; text such as "n/a" fails and
        ' is overwritten with 0.
        bool = IsNumeric(Information("westbc"))
        If bool = False Then
            Information("westbc") = 0
        End If
        bool = IsNumeric(Information("eastbc"))
        If bool = False Then
            Information("eastbc") = 0
        End If
        bool = IsNumeric(Information("northbc"))
        If bool = False Then
            Information("northbc") = 0
        End If
        bool = IsNumeric(Information("southbc"))
        If bool = False Then
            Information("southbc") = 0
        End If
        bool = IsNumeric(Information("leftbc"))
        If bool = False Then
            Information("leftbc") = 0
        End If
        bool = IsNumeric(Information("rightbc"))
        If bool = False Then
            Information("rightbc") = 0
        End If
        bool = IsNumeric(Information("topbc"))
        If bool = False Then
            Information("topbc") = 0
        End If
        bool = IsNumeric(Information("bottombc"))
        If bool = False Then
            Information("bottombc") = 0
        End If
        ' distinfo and Dataqual get the same rule as Information; none of them is read elsewhere
        ' in this file.
        bool = IsNumeric(distinfo("recden"))
        If bool = False Then
            distinfo("recden") = 0
        End If
        bool = IsNumeric(distinfo("transize"))
        If bool = False Then
            distinfo("transize") = 0
        End If
        ' From here on each spref key is one that a writer in this file converts with CDbl or
        ' CInt.
        bool = IsNumeric(spref("semiaxis"))
        If bool = False Then
            spref("semiaxis") = 0
        End If
        bool = IsNumeric(spref("denflat"))
        If bool = False Then
            spref("denflat") = 0
        End If
        bool = IsNumeric(spref("alters"))
        If bool = False Then
            spref("alters") = 0
        End If
        bool = IsNumeric(spref("depthres"))
        If bool = False Then
            spref("depthres") = 0
        End If
        bool = IsNumeric(spref("absres"))
        If bool = False Then
            spref("absres") = 0
        End If
        bool = IsNumeric(spref("orders"))
        If bool = False Then
            spref("orders") = 0
        End If
        bool = IsNumeric(spref("stdparll"))
        If bool = False Then
            spref("stdparll") = 0
        End If
        bool = IsNumeric(spref("longcm"))
        If bool = False Then
            spref("longcm") = 0
        End If
        bool = IsNumeric(spref("feast"))
        If bool = False Then
            spref("feast") = 0
        End If
        bool = IsNumeric(spref("fnorth"))
        If bool = False Then
            spref("fnorth") = 0
        End If
        ' utmzone later goes through CInt, so a value such as "12.5" passes this check and is
        ' rounded there instead of being set to 0.
        bool = IsNumeric(spref("utmzone"))
        If bool = False Then
            spref("utmzone") = 0
        End If
        bool = IsNumeric(spref("sfctrlin"))
        If bool = False Then
            spref("sfctrlin") = 0
        End If
        bool = IsNumeric(spref("azimangl"))
        If bool = False Then
            spref("azimangl") = 0
        End If
        bool = IsNumeric(spref("obqllat"))
        If bool = False Then
            spref("obqllat") = 0
        End If
        bool = IsNumeric(spref("obqllong"))
        If bool = False Then
            spref("obqllong") = 0
        End If
        bool = IsNumeric(spref("svlong"))
        If bool = False Then
            spref("svlong") = 0
        End If
        bool = IsNumeric(spref("sfprjorg"))
        If bool = False Then
            spref("sfprjorg") = 0
        End If
        bool = IsNumeric(spref("arczone"))
        If bool = False Then
            spref("arczone") = 0
        End If
        bool = IsNumeric(spref("azimptl"))
        If bool = False Then
            spref("azimptl") = 0
        End If
        bool = IsNumeric(spref("latprjo"))
        If bool = False Then
            spref("latprjo") = 0
        End If
        bool = IsNumeric(spref("sfctrmer"))
        If bool = False Then
            spref("sfctrmer") = 0
        End If
        bool = IsNumeric(Dataqual("cloud"))
        If bool = False Then
            Dataqual("cloud") = 0
        End If
    End Sub


    ''' <summary>
    ''' Resets the data by copying the blank database over the working one. FileCopy overwrites the
    ''' target; a failure, such as the target being open, is shown in a message box. Both files are
    ''' in the folder that |DataDirectory| names, where the other methods read the database.
    ''' </summary>
    Private Sub btnResetDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetDatabase.Click
        ' When DataDirectory is not set, GetData returns Nothing, CStr keeps it Nothing, and If
        ' falls back to the application's startup folder.
        Dim dataFolder As String = If(CStr(AppDomain.CurrentDomain.GetData("DataDirectory")), Application.StartupPath)
        Dim blankDatabase As String = dataFolder & "\Blank.mdb"
        Dim workingDatabase As String = dataFolder & "\MetadataSpatialGDB.mdb"
        Try
            ' Each writer above opens a new connection per call and disposes it in its Finally, so
            ' none of them keeps the file open between calls.
            FileCopy(blankDatabase, workingDatabase)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
