' Holds module-wide database objects and an abstract base for reading a parts catalog through any
' ADO.NET provider. Derived classes supply the connection, command and adapter factories. The base
' class turns an article number into a table name through strLiTyp and TableName, builds a SELECT
' on TypNr from it, and opens and closes one shared connection in m_conn. Dbok runs that whole
' path once for a fixed article number and returns a negative code for the step that failed. A
' lookup of fixed Double values by two characters of an article number and a catalog exception
' type round out the code.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Module GlobalDbVar

    ''' <summary>
    ''' Module-level instance, created once and shared by all code that uses this module.
    ''' </summary>
    Public DimDataDb As New ClassDimDataDb

#Region "access 3Dcatalog"

    Partial Public MustInherit Class CustomPart3DdataDB

        ''' <summary>
        ''' Made available to derived classes; the base class code itself never reads it.
        ''' </summary>
        Protected Const DEFAULT_DB_FILENAME As String = "Dralavik3Dcatalog_db"

        ''' <summary>
        ''' Set by DBopen and used by DBclose; Protected Friend makes it visible to derived classes
        ''' and the rest of the assembly.
        ''' </summary>
        Protected Friend m_conn As System.Data.Common.DbConnection

        ''' <summary>
        ''' Derived classes supply these values; nothing in the base class reads them.
        ''' </summary>
        Public MustOverride ReadOnly Property order_by_TypNr() As String
        Public MustOverride ReadOnly Property FileOpenDialogFilter As String

        ''' <summary>
        ''' Provider-specific factories: DBopen calls CreateDbConnection on every open, Dbok builds
        ''' its query through CreateDbCommandObject, and CreateDataAdapter wraps
        ''' InternalCreateDataAdapter.
        ''' </summary>
        Public MustOverride Function CreateDbConnection() As System.Data.Common.DbConnection
        Public MustOverride Function CreateDbCommandObject(ByVal strSQL As String) As Common.DbCommand
        Public MustOverride Function InternalCreateDataAdapter() As System.Data.Common.DbDataAdapter

        ''' <summary>
        ''' Returns 0 only when open, query, read and close all succeed. Otherwise it returns the
        ''' code set before the failing step: -1 if opening failed, -2 if building the command or
        ''' running the reader failed, -3 if the read failed, -4 if closing failed. The exception is
        ''' logged and not rethrown.
        ''' </summary>
        Public Function Dbok() As Integer
            Dim iRet As Integer = -1
            Try
                DBopen()
                iRet = -2

                ' Through strLiTyp this number keeps its bare prefix as its type, so the query
                ' targets table TYP11. Read only has to run without error; finding no row still
                ' counts as success.
                Dim tmpDN As String = "112115" ' first regular Artikel
                Using objCommand As Data.Common.DbCommand = CreateDbCommandObject(strSqlSelect(tmpDN))
                    Using dbr As Common.DbDataReader = CreateDbDataReader(objCommand)
                        iRet = -3
                        dbr.Read()
                    End Using
                End Using

                iRet = -4
                DBclose()
                iRet = 0 ' OK, da alle 4 Schritte durchlaufen
            Catch ex As Exception
                LogAndPrint(ex)
                ' The query or the read failed on an open connection.
                If iRet = -2 Or iRet = -3 Then DBclose()
            End Try
            Return iRet
        End Function

        ''' <summary>
        ''' Literals for boolean values in SQL text, overridable for dialects that write them
        ''' differently.
        ''' </summary>
        Public Overridable Function SqlTrue() As String
            Return "1"
        End Function
        Public Overridable Function SqlFalse() As String
            Return "0"
        End Function
        ''' <summary>
        ''' Wraps a new provider adapter around the given command, so filling the adapter runs that
        ''' command as its SELECT.
        ''' </summary>
        Public Function CreateDataAdapter(ByVal objCommand As Common.DbCommand) As Common.DbDataAdapter
            Dim da As Common.DbDataAdapter = InternalCreateDataAdapter()
            da.SelectCommand = objCommand
            Return da
        End Function
        Public Function CreateDbDataReader(ByVal objCommand As Common.DbCommand) As Common.DbDataReader
            Return objCommand.ExecuteReader()
        End Function
        ''' <summary>
        ''' Creates a fresh connection on every call and overwrites m_conn without closing the
        ''' earlier one, so each DBopen must be paired with a DBclose.
        ''' </summary>
        Public Sub DBopen()
            m_conn = CreateDbConnection()
            m_conn.Open()
        End Sub
        ''' <summary>
        ''' Closes whatever m_conn holds; if DBopen has never run, m_conn is still Nothing and this
        ''' throws.
        ''' </summary>
        Public Sub DBclose()
            m_conn.Close()
        End Sub

        ''' <summary>
        ''' Reads a column of the current row by name and turns a database NULL into Integer 0, so
        ''' callers get a number instead of DBNull; other values come back as stored.
        ''' </summary>
        Private Function Value(ByVal dr As System.Data.Common.DbDataReader, ByVal key As String) As Object
            If IsDBNull(dr.Item(key)) Then
                Return 0
            End If
            Return dr.Item(key)
        End Function

        ''' <summary>
        ''' Takes the two characters at positions 3 and 4 of the article number and maps them to a
        ''' fixed Double; for example, "110415" gives key "04" and returns 42.4. The keys have gaps
        ''' (there is no "12" or "15"). Any key not listed, including a shorter key from a short
        ''' input, throws EPart3DdataDB with this method's name and the key.
        ''' </summary>
        Public Function GetLiRohrDMFromClampNo(ByVal strLiArtikel As String) As Double
            Dim strKey As String = Mid(strLiArtikel, 3, 2)
            Select Case strKey
                Case "01" : Return 21.3
                Case "02" : Return 26.9
                Case "03" : Return 33.7
                Case "04" : Return 42.4
                Case "05" : Return 48.3
                Case "06" : Return 60.3
                Case "07" : Return 73.0
                Case "08" : Return 76.1
                Case "09" : Return 88.9
                Case "10" : Return 108.0
                Case "11" : Return 114.3
                Case "13" : Return 133.0
                Case "14" : Return 139.7
                Case "16" : Return 159.0
                Case "17" : Return 168.3
                Case "19" : Return 193.7
                Case "22" : Return 219.1
                Case "24" : Return 244.5
                Case "26" : Return 267.0
                Case "27" : Return 273.0
                Case "32" : Return 323.9
                Case "36" : Return 355.6
                Case "37" : Return 368.0
                Case "38" : Return 377.0
                Case "41" : Return 406.4
                Case "42" : Return 419.0
                Case "46" : Return 457.2
                Case "51" : Return 508.0
                Case "56" : Return 558.8
                Case "61" : Return 609.6
                Case "66" : Return 660.4
                Case "71" : Return 711.2
                Case "76" : Return 762.0
                Case "81" : Return 812.8
                Case "86" : Return 864.0
                Case "91" : Return 914.4
                Case "97" : Return 965.0
                Case "T0" : Return 1016.0
                Case "T1" : Return 1067.0
                Case "T2" : Return 1118.0
                Case "T3" : Return 1168.0
                Case "T4" : Return 1219.0
                Case Else
                    Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                    Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0RohrIdX1NotDefined, method, strKey))
            End Select
        End Function


        ''' <summary>
        ''' Classifies an article number by its first two characters, refined by characters at fixed
        ''' positions or at its end. The first matching branch wins, and a number that no rule
        ''' covers keeps its bare prefix as its type. Tests such as &lt; "3" compare strings, so
        ''' they compare characters, not numbers.
        ''' </summary>
        Public Function strLiTyp(ByVal strArtNo As String) As String

            Dim strPrefix As String
            Dim strSuffix As String
            Dim strType As String

            strPrefix = Left(strArtNo, 2)
            strSuffix = Right(strArtNo, 3)
            strType = strPrefix
            ' The suffix "-IP" wins over every prefix rule below.
            If strSuffix = "-IP" Then
                strType = "__IP"
            ElseIf strPrefix = "42" And Mid(strArtNo, 3, 2) = "00" Then
                strType = strPrefix & "00"
            ElseIf (strPrefix = "12" Or strPrefix = "13" Or strPrefix = "14") And Mid(strArtNo, 4, 1) = "9" Then
                strType = "12_9"
            ElseIf (strPrefix = "12" Or strPrefix = "13" Or strPrefix = "14") And Mid(strArtNo, 4, 1) <> "9" Then
                strType = "12"
            ElseIf strPrefix = "16" And Right(strArtNo, 1) = "9" Then
                strType = strPrefix & "_9"
            ElseIf strPrefix = "16" And (Mid(strArtNo, 5, 1) = "1" Or Mid(strArtNo, 5, 1) = "5") Then
                strType = strPrefix & "_15"
            ElseIf strPrefix = "16" And (Mid(strArtNo, 5, 1) = "2" Or Mid(strArtNo, 5, 1) = "6") Then
                strType = strPrefix & "_25"
            ElseIf strPrefix = "19" And (Mid(strArtNo, 5, 1) = "3" Or Mid(strArtNo, 5, 1) = "4" Or Mid(strArtNo, 5, 1) = "7" Or Mid(strArtNo, 5, 1) = "8") Then
                strType = strPrefix & "_G"
            ElseIf strPrefix = "20" And Mid(strArtNo, 4, 1) = "2" Then
                strType = strPrefix & "2"
            ElseIf strPrefix = "20" And Mid(strArtNo, 4, 1) = "9" Then
                strType = strPrefix & "9"
            ElseIf strPrefix = "27" And Mid(strArtNo, 4, 1) = "2" Then
                strType = strPrefix & "_2"
            ElseIf strPrefix = "27" And Mid(strArtNo, 4, 1) = "9" Then
                strType = strPrefix & "_9"
            ElseIf strPrefix = "29" And Mid(strArtNo, 4, 1) <> "9" And (Mid(strArtNo, 5, 1) = "1" Or Mid(strArtNo, 5, 1) = "5") Then
                strType = strPrefix & "_1"
            ElseIf strPrefix = "29" And Mid(strArtNo, 4, 1) <> "9" And (Mid(strArtNo, 5, 1) = "2" Or Mid(strArtNo, 5, 1) = "6") Then
                strType = strPrefix & "_2"
            ElseIf strPrefix = "29" And Mid(strArtNo, 4, 1) = "9" Then
                strType = strPrefix & "_9"
            ElseIf strPrefix = "41" And Mid(strArtNo, 6, 1) < "3" Then
                strType = strPrefix & "_1"
            ElseIf strPrefix = "41" And Mid(strArtNo, 6, 1) >= "3" Then
                strType = strPrefix & "_3"
            ElseIf strPrefix = "42" And Mid(strArtNo, 3, 2) = "00" Then
                strType = strPrefix & "_00"
            ElseIf strPrefix = "42" And Mid(strArtNo, 5, 2) = "17" Then
                strType = strPrefix & "_17"
            ElseIf strPrefix = "44" And Mid(strArtNo, 5, 1) = "5" Then
                strType = strPrefix & "_5"
            ElseIf strPrefix = "49" And Mid(strArtNo, 5, 2) < "10" Then
                strType = strPrefix & "_0"
            ElseIf strPrefix = "49" And Mid(strArtNo, 6, 1) < "3" Then
                strType = strPrefix & "_1"
            ElseIf strPrefix = "49" And Mid(strArtNo, 6, 1) >= "3" Then
                strType = strPrefix & "_2"
            ElseIf strPrefix = "41" And Mid(strArtNo, 5, 2) = "17" Or strPrefix = "53" Or strPrefix = "54" Or strPrefix = "57" Then
                strType = strPrefix & "_" & Right(strArtNo, 2)
            ElseIf strPrefix = "79" And Mid(strArtNo, 5, 2) = "11" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "21" _
                                        Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "51" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "61" Then
                strType = strPrefix & "_11"
            ElseIf strPrefix = "79" And Right(strArtNo, 1) = "5" Then
                strType = strPrefix & "_15"
            ElseIf strPrefix = "79" And Mid(strArtNo, 5, 2) = "19" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "29" _
                                        Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "59" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "69" Then
                strType = strPrefix & "_19"
            ElseIf strPrefix = "79" And Mid(strArtNo, 5, 2) = "17" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "27" _
                                        Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "57" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "67" Then
                strType = strPrefix & "_17"
            ElseIf strPrefix = "79" And Right(strArtNo, 1) = "6" Then
                strType = strPrefix & "_26"
            ElseIf strPrefix = "79" And Right(strArtNo, 1) = "7" Then
                strType = strPrefix & "_37"
            ElseIf strPrefix = "79" And Mid(strArtNo, 5, 2) = "34" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "39" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "84" Or strPrefix = "79" And Mid(strArtNo, 5, 2) = "89" Then
                strType = strPrefix & "_34_39"
            ElseIf strPrefix = "44..5." And Mid(strArtNo, 5, 1) = "5" Then
                strType = strPrefix & "_5"
            ElseIf strPrefix = "58" And Mid(strArtNo, 6, 1) = "1" Or strPrefix = "58" And Mid(strArtNo, 6, 1) = "2" Then
                strType = strPrefix & "_12"
            ElseIf strPrefix = "58" Then
                strType = strPrefix & "_3456"
            ElseIf strPrefix = "66" Or strPrefix = "67" Then
                strType = "65"
            ElseIf strPrefix = "76" And Mid(strArtNo, 3, 2) = "00" Then
                strType = strPrefix & "0"
            ElseIf strPrefix = "76" Then
                strType = strPrefix & "1"
            End If

            Return strType

        End Function

        ''' <summary>
        ''' Each catalog table is named TYP plus the type, so "420012" reads from TYP4200 and
        ''' "112115" from TYP11.
        ''' </summary>
        Public Function TableName(ByVal strArtNo As String) As String
            Return "TYP" & strLiTyp(strArtNo)
        End Function

        ''' <summary>
        ''' Single quotes in the article number are doubled so it stays one string literal in the
        ''' WHERE clause; the table name is inserted as built.
        ''' </summary>
        Public Function strSqlSelect(ByVal strArtNo As String) As String
            Return "SELECT * FROM " & TableName(strArtNo) & " WHERE (TypNr = '" & Replace(strArtNo, "'", "''") & "')"
        End Function

        ''' <summary>
        ''' Wraps an SQL expression in FLOOR so it rounds down; overridable for dialects with
        ''' another function.
        ''' </summary>
        Public Overridable Function SqlRound(ByVal s As String) As String
            Return "FLOOR( " & s & ")"
        End Function

    End Class

    ''' <summary>
    ''' Raised when a catalog lookup cannot be resolved, as GetLiRohrDMFromClampNo does for an
    ''' unknown key.
    ''' </summary>
    Public Class EPart3DdataDB : Inherits Exception
        Public Sub New(ByVal ErrMsg As String)
            MyBase.New(ErrMsg)
        End Sub
        ''' <summary>
        ''' Message returns the ErrMsg passed to New.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return MyBase.Message
            End Get
        End Property

    End Class

#End Region

End Module
