' Looks up catalog rows for the plant support parts in a Firebird database. The partial base class
' gets a lookup that, for one article number, picks the row with the smallest length L not below a
' requested length and copies its columns into a TYPE79_34_39 record. It throws EPart3DdataDB when
' the query returns no rows. The sealed subclass supplies the Firebird pieces the base class
' relies on: a connection to a catalog file named in settings or found beside the plugin assembly,
' commands bound to the shared field m_conn, and an empty data adapter. Commands built here run on
' whatever m_conn holds, so it has to be assigned and open before they execute.
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports Microsoft.VisualBasic

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DRALAVIK.Velvavex4Plant3D.TypeStructs
Imports Autodesk.AutoCAD.Interop
Imports System.Data.Common
Imports Autodesk.AutoCAD.GraphicsInterface

Imports Autodesk.ProcessPower.PnP3dObjects
Imports Autodesk.ProcessPower.PnP3dDataLinks
Imports Autodesk.ProcessPower.ProjectManager

Partial Friend Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB
#Region "Methods"
        ''' <summary>
        ''' Sucht das Bauteil mit passendem Durchmesser oder größerem Durchmesser 
        ''' </summary>
        ''' <param name="strArtNo">ArtNum-String wie in Datenbank</param>
        ''' <param name="CurrentLdim">passender Durchmesser oder nächstgrößerer</param>
        ''' <returns>Bauteildatensatz oder Err die Function " &amp; System.Reflection.MethodBase.GetCurrentMethod.Name</returns>
        ''' <remarks></remarks>
        Function LiDB_GetType79_34_39(ByVal strArtNo As String,
                                             ByVal CurrentLdim As Double) As TYPE79_34_39
            ' Start value for the running minimum of l. Any real length below it replaces it. If
            ' every returned row has L at or above this value, the record comes back with l still
            ' set to it and all other fields left at their defaults.
            Const dummy_Artno_Length As Double = 999999
            Dim strSelect As String

            Dim Typ79_34_39 As New TYPE79_34_39
            Typ79_34_39.l = dummy_Artno_Length
            strSelect = strSqlSelect(strArtNo)
            ' The condition is appended with "and", so the base select from strSqlSelect must
            ' already end in a condition. Invariant culture keeps the decimal separator a dot on
            ' any locale, so 120.5 is sent as "120.5", not "120,5". L*1 makes the database compare
            ' a numeric expression.
            strSelect &= " and ((L*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
            Using RoheisenLagerungenCmd As DbCommand = CreateDbCommandObject(strSelect)
                Using RoheisenLagerungenDataReader As System.Data.Common.DbDataReader = CreateDbDataReader(RoheisenLagerungenCmd)
                    Dim found As Boolean = False
                    ' The rows are scanned for the minimum here rather than relying on an ORDER
                    ' BY, so row order does not matter.
                    While RoheisenLagerungenDataReader.Read
                        found = True
                        ' Keeps the smallest L that is still at least CurrentLdim. Example with
                        ' CurrentLdim 120 and rows L = 150, 130, 200: 999999 > 150 takes 150, then
                        ' 130 < 150 takes 130, and 200 is skipped, so l = 130. On ties, the first
                        ' row read wins.
                        If Typ79_34_39.l > RoheisenLagerungenDataReader("l") And
                            RoheisenLagerungenDataReader("l") >= CurrentLdim Then
                            Typ79_34_39.l = RoheisenLagerungenDataReader("l")
                            Typ79_34_39.TypNr = RoheisenLagerungenDataReader("TypNr")
                            ' Only the three text columns are checked for DBNull and mapped to an
                            ' empty string. The numeric columns below are assigned directly from
                            ' the reader.
                            If IsDBNull(RoheisenLagerungenDataReader("CAT_METRIC")) Then
                                Typ79_34_39.CAT_METRIC = ""
                            Else
                                Typ79_34_39.CAT_METRIC = CStr(RoheisenLagerungenDataReader("CAT_METRIC"))
                            End If
                            If IsDBNull(RoheisenLagerungenDataReader("CAT_IMPERIAL")) Then
                                Typ79_34_39.CAT_IMPERIAL = ""
                            Else
                                Typ79_34_39.CAT_IMPERIAL = CStr(RoheisenLagerungenDataReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(RoheisenLagerungenDataReader("IS_NUCLEAR")) Then
                                Typ79_34_39.IS_NUCLEAR = ""
                            Else
                                Typ79_34_39.IS_NUCLEAR = CStr(RoheisenLagerungenDataReader("IS_NUCLEAR"))
                            End If
                            Typ79_34_39.U = RoheisenLagerungenDataReader("U")
                            Typ79_34_39.w = RoheisenLagerungenDataReader("w")
                            Typ79_34_39.s = RoheisenLagerungenDataReader("s")
                            Typ79_34_39.B = RoheisenLagerungenDataReader("B")
                            Typ79_34_39.e = RoheisenLagerungenDataReader("e")
                            Typ79_34_39.r = RoheisenLagerungenDataReader("r")
                            Typ79_34_39.c = RoheisenLagerungenDataReader("c")
                            Typ79_34_39.v = RoheisenLagerungenDataReader("v")
                            Typ79_34_39.t = RoheisenLagerungenDataReader("t")
                            Typ79_34_39.P = RoheisenLagerungenDataReader("P")
                            Typ79_34_39.Q = RoheisenLagerungenDataReader("Q")
                        End If
                    End While
                    ' The function result is set before the found check, so a normal return
                    ' carries the best row.
                    LiDB_GetType79_34_39 = Typ79_34_39
                    ' found is true as soon as any row is read, even one that did not pass the
                    ' minimum test. The exception therefore fires only for an empty result set.
                    ' Its message includes the full SQL text for diagnosis.
                    If Not found Then
                        LiDB_GetType79_34_39 = New TYPE79_34_39
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf &
                                            "SQL : """ & RoheisenLagerungenCmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function

#End Region

    End Class

#Region "Class Firebird database"
    ''' <summary>
    ''' Database access for the Firebird catalog database.
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class ClassDimDataDb
        Inherits CustomPart3DdataDB

        ''' <summary>
        ''' Name der Datenbankdatei
        ''' </summary>
        ''' <remarks></remarks>
        Const FIREBIRD_DB_FILENAME As String = "Dralavik3Dcatalog_db.fdb"

#Region "Properties"
        ''' <summary>
        ''' Filter in the standard file dialog format, a description and a pattern separated by "|".
        ''' </summary>
        Public Overrides ReadOnly Property FileOpenDialogFilter() As String
            Get
                Return "Firebird database files (*.fdb)|*.fdb"
            End Get
        End Property

        ''' <summary>
        ''' ORDER BY clause text that sorts by the TypNr column, for queries that need a stable type
        ''' order.
        ''' </summary>
        Public Overrides ReadOnly Property order_by_TypNr() As String
            Get
                Return "order by TypNr"
            End Get
        End Property


#End Region

#Region "Methods"

#Region "Methods FireBird Specific"
        Private Function GetFirebirdConnectionString(ByVal User As String,
                                                     ByVal Password As String,
                                                     ByVal Database As String,
                                                     ByVal DataSource As String,
                                                     ByVal Port As String,
                                                     ByVal Dialect As Integer,
                                                     ByVal Charset As String,
                                                     ByVal Role As String,
                                                     ByVal Connection_lifetime As Integer,
                                                     ByVal Pooling As Boolean,
                                                     ByVal MinPoolSize As Integer,
                                                     ByVal MaxPoolSize As Integer,
                                                     ByVal Packet_Size As Integer,
                                                     ByVal ServerType As Char
                                                     ) As String


            ' Five numbered placeholders are filled positionally, in the order of the arguments
            ' passed to String.Format below.
            Dim fbFormat As String = "User={0};Password={1};Database={2};Dialect={3};ServerType={4}"

            Return String.Format(fbFormat,
                       User,
                       Password,
                       Database,
                       Dialect,
                       ServerType
                       )

        End Function

#End Region

#Region "Methods DB Adapter"
        ''' <summary>
        ''' Return new DB Connection object
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CreateDbConnection() As DbConnection
            Dim connectionString As String
            ' connection parms
            Dim Dialect As Integer
            Dim Charset As String
            Dim Role As String
            Dim Packet_Size As Integer
            Dim DB_client As String
            Dim DataSource As String
            Dim User As String
            Dim Password As String
            Dim Database As String
            Dim Connection_lifetime As Integer
            Dim Pooling As Boolean
            Dim MinPoolSize As Integer
            Dim MaxPoolSize As Integer
            Dim ServerType As Char
            Dim Port As String

            'Dralavik3Dcatalog_db.fdb is hard coded in APPLICATIONCONFIGLICAD4PLANT3D_XML_FILENAME
            '    DatabaseName = C:\Users\Public\Documents\Dralavik3Dcatalog_db.fdb
            'In case the content of APPLICATIONCONFIGLICAD4PLANT3D_XML_FILENAME has been erased
            'Or in case the content of APPLICATIONCONFIGLICAD4PLANT3D_XML_FILENAME is invalid
            'we just take the full path where the plugin is located, and we try to get the File
            'from it.
            '3D catalog is always located with PlugIn file
            If Not My.VelvavexAcadPlugInSettings.DatabaseName.Equals(String.Empty) Then
                ' A non-empty settings value is taken as the full path of the catalog file.
                Database = My.VelvavexAcadPlugInSettings.DatabaseName
            Else
                ' The fallback path is the folder of the executing assembly's first module,
                ' combined with the fixed catalog file name.
                Dim executingModule As [Module] = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)
                Dim strFileName As String = executingModule.FullyQualifiedName
                Database = System.IO.Path.GetDirectoryName(strFileName)
                Database = System.IO.Path.Combine(Database, FIREBIRD_DB_FILENAME)
            End If
            ' Fails early with a localized message naming the path, rather than leaving the
            ' Firebird client to fail on connect.
            If Not System.IO.File.Exists(Database) Then
                Throw New System.Exception(String.Format(My.Resources.Resources.DatabaseFileX0NotFound, Database))
            End If

            ' DB_client becomes ServerType through CChar, so "1" yields the character '1'. The
            ' Firebird ADO.NET provider reads server type 1 as the embedded server.
            DB_client = "1"
            User = "SYSDBA"
            Password = "masterkey"
            DataSource = ""
            Port = ""
            ' Dialect 3 selects Firebird's current SQL dialect.
            Dialect = 3
            Charset = "NONE"
            Role = ""
            Connection_lifetime = 15
            Pooling = True
            MinPoolSize = 0
            MaxPoolSize = 50
            Packet_Size = 8192
            ServerType = CChar(DB_client)

            connectionString = GetFirebirdConnectionString(
                            User,
                            Password,
                            Database,
                            DataSource,
                            Port,
                            Dialect,
                            Charset,
                            Role,
                            Connection_lifetime,
                            Pooling,
                            MinPoolSize,
                            MaxPoolSize,
                            Packet_Size,
                            ServerType
                            )

            ' The connection is returned unopened. The caller owns it and must open and dispose
            ' it.
            Return New FirebirdSql.Data.FirebirdClient.FbConnection(connectionString)
        End Function

        ''' <summary>
        ''' Return new DB Command 
        ''' </summary>
        ''' <param name="strSQL"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CreateDbCommandObject(ByVal strSQL As String) As DbCommand
            ' The command is not given its own connection. It is bound to the shared m_conn as it
            ' stands at creation time, so replacing m_conn later does not rebind commands already
            ' created.
            Dim fbCmd As New FirebirdSql.Data.FirebirdClient.FbCommand
            fbCmd.CommandText = strSQL
            fbCmd.Connection = m_conn
            Return fbCmd
        End Function

        '''<summary>
        ''' Return a new DB Data Adapter Object 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function InternalCreateDataAdapter() As DbDataAdapter
            ' The adapter has no select command or connection yet. The caller must set them before
            ' using Fill.
            Return New FirebirdSql.Data.FirebirdClient.FbDataAdapter
        End Function

#End Region

#End Region

    End Class
#End Region
End Module
