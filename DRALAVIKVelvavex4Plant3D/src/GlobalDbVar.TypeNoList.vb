' Reads part catalogue data for the partial base class. LiDB_GetTypeNoList splits a
' comma-separated table list, builds one SELECT per table with column choices and an optional
' length filter that depend on the type code, unions them, and copies each row into a seven-row
' Object array. GetMaxTravel supplies the travel value stored in that array, which also turns E
' into its second E value. The four LiDB_GetType functions each read the first row of the command
' built by strSqlSelect into a structure and throw EPart3DdataDB when no row comes back. Every
' command and reader is disposed through nested Using blocks.
Imports System.Data.OleDb
Imports FirebirdSql.Data.FirebirdClient
Imports System.Globalization
Imports System.Data.Common
Imports System.Collections.Generic



Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB ' partial base class
        ''' <summary>
        ''' Returns a two-dimensional array with one column per type number found. Row 0 holds
        ''' TypNr, row 1 holds 0 or Nothing, row 2 holds the travel or Nothing, rows 3 and 4 hold
        ''' the E pair, and rows 5 and 6 hold the L pair. The caller reads rows by these fixed
        ''' indexes. With the default Ldim of -1, the length filter keeps every row whose length is
        ''' at least -1.
        ''' </summary>
        Public Function LiDB_GetTypeNoList(ByVal strLiType As String, ByVal strTabName As String, ByVal HasBlockPos As Boolean, ByVal HasEdim As Boolean, ByVal HasLdim As Boolean, Optional ByVal Ldim As Double = -1) As Object
            Dim BadData As Boolean
            Dim strKeyType As String
            Dim strTypeOrderCondition As String
            Dim strWhereCondition As String
            Dim idx As Integer
            ' Holds six names (indexes 0 to 5). A list with more than six tables raises
            ' IndexOutOfRangeException during the split, and the Try has no Catch, so the
            ' exception reaches the caller.
            Dim strTabNames(5) As String
            ' Rows are the fields and columns are the records, because ReDim Preserve may only
            ' resize the last dimension.
            Dim Data(6, 0) As Object
            Dim pt As Long

            Dim BusyStrSQL As String
            Dim strSelStat As String

            Try
                ' split the table list into the single table members
                pt = InStr(1, strTabName, ", ", CompareMethod.Text)
                idx = 0
                Do While pt > 0
                    strTabNames(idx) = Left(strTabName, pt - 1)
                    strTabName = Mid(strTabName, pt + 2)
                    idx = idx + 1
                    pt = InStr(1, strTabName, ", ", CompareMethod.Text)
                Loop
                ' The remainder is always stored, so an empty strTabName puts "" in slot 0 and the
                ' union loop below then builds no SELECT at all.
                strTabNames(idx) = strTabName

                'default:
                strKeyType = "TypNr"
                strWhereCondition = ""
                strTypeOrderCondition = ""
                ' This is the sort used when only one table is queried; several tables switch to a
                ' positional order further down.
                strSelStat = order_by_TypNr

                If HasEdim Then
                    If strLiType = "TYPE25" Or strLiType = "TYPE26" Then
                        ' X is aliased as E so that reading the column "e" below finds it for
                        ' these types as well.
                        strKeyType = strKeyType & ", X as E"

                    ElseIf strLiType = "TYPE30" Or strLiType = "TYPE39" Or strLiType = "TYPE58...[12]" Or strLiType = "TYPE58...[3456]" Or strLiType = "TYPE29..2." Then
                        ' These type codes store a ready E range. This list must stay identical to
                        ' the one tested when reading rows, or the reader asks for columns the
                        ' query did not select.
                        strKeyType = strKeyType & ", Emin, Emax"
                    Else
                        strKeyType = strKeyType & ", E"
                    End If
                End If

                If HasLdim Then
                    If strLiType = "TYPE79..15" Then
                        ' The lower length bound is a third of the smallest Lmax. For Lmax values
                        ' 300 and 600 this gives L_min 100 and L_max 600. Ldim is written with the
                        ' invariant culture, so 12.5 becomes "12.5" and not "12,5" in the SQL
                        ' text.
                        strKeyType = strKeyType & ", " & SqlRound("(min(Lmax) / 3)") & " as L_min,  " & SqlRound("max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE79..11" Then
                        strKeyType = strKeyType & ", " & SqlRound("(min(Lmax) / 3)") & " as L_min,  " & SqlRound("max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE79..[12]7" Then
                        strKeyType = strKeyType & ", " & SqlRound("(min(Lmax) / 3)") & " as L_min,  " & SqlRound("max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE79..19" Then
                        strKeyType = strKeyType & ", " & SqlRound("(min(Lmax) / 3)") & " as L_min,  " & SqlRound("max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE79..37" Then
                        strKeyType = strKeyType & ", " & SqlRound(" (min(Lmax) / 3)") & " as L_min, " & SqlRound("max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE79..3[49]" Then
                        ' This branch works on column L, not Lmax, so both the aggregate and the
                        ' filter use L.
                        strKeyType = strKeyType & ", " & SqlRound(" (min(L) / 3)") & " as L_min,  " & SqlRound("max(L)") & " as L_max"
                        strWhereCondition = "where L >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE20.9.." Then
                        ' The source table already carries a length range, so the query aggregates
                        ' the stored L_min and L_max instead of deriving them from one column.
                        strKeyType = strKeyType & ",  " & SqlRound("min(L_min)") & "as L_min,  " & SqlRound(" max(L_max)") & " as L_max"
                        strWhereCondition = "where L_max >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE27.9.." Then
                        strKeyType = strKeyType & ",  " & SqlRound("min(Lmin)") & " as L_min,  " & SqlRound("max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    ElseIf strLiType = "TYPE33" Then
                        strKeyType = strKeyType & ",  " & SqlRound("min(Lmin)") & " as L_min, " & SqlRound(" max(Lmax)") & " as L_max"
                        strWhereCondition = "where Lmax >= " & Ldim.ToString(CultureInfo.InvariantCulture)

                    ElseIf strLiType = "TYPE65, 66 & 67" Then
                        ' The lower bound depends on the characters of typnr. Numbers starting
                        ' "65" use min(L). For other numbers the fourth character decides: '1'
                        ' gives min(L), '2' gives a third of L, '0' gives a fixed 500, and
                        ' anything else gives L minus 499. For example, a fourth character '5'
                        ' with L 1000 yields 501.
                        strKeyType = strKeyType & ", " & SqlRound("(CASE  substring(typnr from 1 for 2)" & vbCrLf &
                                                                  "   WHEN '65' THEN min(L)" & vbCrLf &
                                                                  "   Else" & vbCrLf &
                                                                  "        CASE  substring(typnr from 4 for 1)" & vbCrLf &
                                                                  "           WHEN '1' THEN" & vbCrLf &
                                                                  "             min(L)" & vbCrLf &
                                                                  "           WHEN '2' THEN" & vbCrLf &
                                                                  "             min(L / 3)" & vbCrLf &
                                                                  "           WHEN '0' THEN" & vbCrLf &
                                                                  "             min(500)" & vbCrLf &
                                                                  "           ELSE" & vbCrLf &
                                                                  "             min(L - 499)" & vbCrLf &
                                                                  "        End" & vbCrLf &
                                                                  "End)") & " as L_min,  " &
                                                      SqlRound("max(L)") & " as L_max"
                        strWhereCondition = "where L >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    Else
                        ' Any type code not listed above takes the plain minimum and maximum of L.
                        strKeyType = strKeyType & ",  " & SqlRound("min(L)") & " as L_min,  " & SqlRound("max(L)") & " as L_max"
                        strWhereCondition = "where L >= " & Ldim.ToString(CultureInfo.InvariantCulture)
                    End If
                    ' The aggregates require grouping, and every non-aggregated column in the
                    ' select list has to appear in GROUP BY.
                    strTypeOrderCondition = "GROUP BY TypNr"

                    If HasEdim Then
                        ' Adds the same E columns the select list received, chosen by whether Emin
                        ' was added earlier.
                        strTypeOrderCondition = strTypeOrderCondition & If(strKeyType.Contains("Emin"), ", Emin, Emax", ", E")
                    End If
                End If

                ' DISTINCT drops duplicates within one table, and UNION below also drops
                ' duplicates across tables.
                BusyStrSQL = "SELECT distinct " & strKeyType

                idx = 0
                Dim strUnionCmd As String = ""
                ' The first empty entry ends the list, so entries left from the split are never
                ' used. Each table's select gets the filter and the grouping.
                Do While strTabNames(idx) <> ""
                    If strUnionCmd <> "" Then
                        strUnionCmd = strUnionCmd & " union "
                    End If
                    ' Every arm gets the same column list, filter and grouping, so all union arms
                    ' have matching columns.
                    strUnionCmd = strUnionCmd & BusyStrSQL & " from " & strTabNames(idx) & " " & strWhereCondition & " " & strTypeOrderCondition
                    idx = idx + 1
                Loop

                ' ACHTUNG! Muss dem insert table enspechen! -> LIFO
                If idx > 1 Then
                    ' "order by 1" sorts the whole union by its first column, which is TypNr in
                    ' every arm.
                    strSelStat = "order by 1"
                End If

                ' The order clause is appended once at the end, so it applies to the combined
                ' result and not to a single arm.
                strUnionCmd = strUnionCmd & " " & strSelStat

                BadData = False

                Using cmd As DbCommand = CreateDbCommandObject(strUnionCmd)
                    Using dRdr As DbDataReader = CreateDbDataReader(cmd)

                        ' An empty result throws instead of returning the initial one-column
                        ' array.
                        If dRdr.HasRows Then
                            idx = 0
                            Do While dRdr.Read()
                                ' Each kept row adds one column. ReDim Preserve copies the whole
                                ' array every time, so the cost grows with the row count.
                                ReDim Preserve Data(6, idx)
                                ' A null key is written into the current column but idx is not
                                ' advanced, so the next row overwrites it. If every row has a null
                                ' key, the single column keeps DBNull in row 0.
                                Data(0, idx) = dRdr("TypNr")
                                ' #KN1: 2011-02-02
                                If IsDBNull(Data(0, idx)) Then
                                    ' BadData limits the warning to one message box per call,
                                    ' however many null keys appear.
                                    If Not BadData Then
                                        BadData = True
                                        MsgBox("The database contains null values as keys!" & vbLf & _
                                               "The following SQL string produce this message:" & vbLf & vbLf & _
                                               strUnionCmd, MsgBoxStyle.Critical, "Corrupt database file")
                                    End If
                                Else
                                    If HasBlockPos Then
                                        ' Row 1 is set to 0 as a starting value, and row 2 takes
                                        ' the travel derived from the type number.
                                        Data(1, idx) = 0
                                        Data(2, idx) = GetMaxTravel(CStr(dRdr("TypNr")))
                                    Else
                                        Data(1, idx) = Nothing
                                        Data(2, idx) = Nothing
                                    End If

                                    If HasEdim Then
                                        ' This must match the type list used when the select list
                                        ' was built, so that Emin and Emax exist in the reader.
                                        If strLiType = "TYPE30" Or strLiType = "TYPE39" Or strLiType = "TYPE58...[12]" Or strLiType = "TYPE58...[3456]" Or strLiType = "TYPE29..2." Then

                                            Data(3, idx) = dRdr("Emin")
                                            Data(4, idx) = dRdr("Emax")
                                        ElseIf strLiType = "TYPE16..15" Or strLiType = "TYPE16..25" Or Left(strLiType, 6) = "TYPE19" Then

                                            Data(3, idx) = dRdr("e")
                                            ' For these types the second E value lies below E by
                                            ' the travel. For example, E 50 with travel 10 gives
                                            ' 40, while the branch below gives 60.
                                            Data(4, idx) = Data(3, idx) - Data(2, idx)
                                        Else
                                            Data(3, idx) = dRdr("e")
                                            Data(4, idx) = Data(3, idx) + Data(2, idx)
                                        End If
                                    Else
                                        Data(3, idx) = Nothing
                                        Data(4, idx) = Nothing
                                    End If

                                    If HasLdim Then
                                        Dim s As String = Data(0, idx)

                                        ' Type numbers starting "67" with a fourth character "1"
                                        ' get L_max as the lower value too, so both bounds are the
                                        ' longest length.
                                        If Left(s, 2) = "67" And Mid(s, 4, 1) = "1" Then
                                            Data(5, idx) = dRdr("L_max")
                                        Else
                                            Data(5, idx) = dRdr("L_min")
                                        End If

                                        Data(6, idx) = dRdr("L_max")
                                    Else
                                        Data(5, idx) = Nothing
                                        Data(6, idx) = Nothing
                                    End If

                                    idx = idx + 1
                                End If
                            Loop

                            ' The returned array has one column per row with a non-null key, plus
                            ' a trailing column if the last row's key was null.
                            Return Data

                        Else
                            ' no rows selected
                            Dim strCurrentMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                            ' The message reports only the select prefix held in BusyStrSQL, not
                            ' the full union text.
                            Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0SelStrX1ReturnedNoRows, strCurrentMethod, BusyStrSQL))
                        End If
                    End Using
                End Using
            Finally

            End Try

        End Function

        ' Planet 2D FKN: BEWP58 Kugelgelenkgehäuse
        Public Function LiDB_GetType3L(ByVal strArtNo As String) As TypeStructs.TYPE3L

            ' The structure is filled field by field and returned only after the first row has
            ' been read completely.
            Dim Data As TypeStructs.TYPE3L

            ' Only the first returned row is used; any further rows are ignored.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dRdr As DbDataReader = CreateDbDataReader(cmd)
                    If dRdr.Read() Then
                        Data.TypNr = CType(dRdr("TypNr"), String)
                        ' Nulls in the three catalogue text columns become "". The numeric columns
                        ' are cast directly, so a null in one of them raises InvalidCastException
                        ' instead.
                        If IsDBNull(dRdr("CAT_METRIC")) Then
                            Data.CAT_METRIC = ""
                        Else
                            Data.CAT_METRIC = CType(dRdr("CAT_METRIC"), String)
                        End If
                        If IsDBNull(dRdr("CAT_IMPERIAL")) Then
                            Data.CAT_IMPERIAL = ""
                        Else
                            Data.CAT_IMPERIAL = CType(dRdr("CAT_IMPERIAL"), String)
                        End If
                        If IsDBNull(dRdr("IS_NUCLEAR")) Then
                            Data.IS_NUCLEAR = ""
                        Else
                            Data.IS_NUCLEAR = CType(dRdr("IS_NUCLEAR"), String)
                        End If
                        Data.DA = CType(dRdr("DA"), Double)
                        Data.B1 = CType(dRdr("B1"), Double)
                        Data.F = CType(dRdr("F"), Double)
                        Data.N = CType(dRdr("N"), Double)
                        Return Data
                    End If

                    ' part not found in datatable or SQL string returned no rows
                    Dim strCurrentMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                    ' Reached only when Read returns False. The message includes the article
                    ' number and the full command text.
                    Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, strCurrentMethod, strArtNo, vbCrLf, cmd.CommandText))
                End Using
            End Using

        End Function

        ' Planet 2D FKN: BEWP04
        Public Function LiDB_GetType__IP(ByVal strArtNo As String) As TypeStructs.TYPE__IP

            ' Uses the same first-row pattern as the other readers, with DA, b, B42 and T as the
            ' numeric fields.
            Dim Data As TypeStructs.TYPE__IP

            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dRdr As DbDataReader = CreateDbDataReader(cmd)
                    If dRdr.Read() Then
                        Data.TypNr = CType(dRdr("TypNr"), String)
                        If IsDBNull(dRdr("CAT_METRIC")) Then
                            Data.CAT_METRIC = ""
                        Else
                            Data.CAT_METRIC = CType(dRdr("CAT_METRIC"), String)
                        End If
                        If IsDBNull(dRdr("CAT_IMPERIAL")) Then
                            Data.CAT_IMPERIAL = ""
                        Else
                            Data.CAT_IMPERIAL = CType(dRdr("CAT_IMPERIAL"), String)
                        End If
                        If IsDBNull(dRdr("IS_NUCLEAR")) Then
                            Data.IS_NUCLEAR = ""
                        Else
                            Data.IS_NUCLEAR = CType(dRdr("IS_NUCLEAR"), String)
                        End If
                        Data.DA = CType(dRdr("DA"), Double)
                        Data.b = CType(dRdr("b"), Double)
                        Data.B42 = CType(dRdr("B42"), Double)
                        Data.T = CType(dRdr("T"), Double)
                        Return Data
                    End If

                    ' part not found in datatable or SQL string returned no rows
                    Dim strCurrentMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                    Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, strCurrentMethod, strArtNo, vbCrLf, cmd.CommandText))
                End Using
            End Using
        End Function

        ' Planet 2D FKN: BEWP42
        Public Function LiDB_GetType4200(ByVal strArtNo As String) As TypeStructs.TYPE4200

            ' Reads only the three text columns plus B and T; any null in B or T fails the cast.
            Dim Data As TypeStructs.TYPE4200

            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dRdr As DbDataReader = CreateDbDataReader(cmd)
                    If dRdr.Read() Then

                        Data.TypNr = CType(dRdr("TypNr"), String)
                        If IsDBNull(dRdr("CAT_METRIC")) Then
                            Data.CAT_METRIC = ""
                        Else
                            Data.CAT_METRIC = CType(dRdr("CAT_METRIC"), String)
                        End If
                        If IsDBNull(dRdr("CAT_IMPERIAL")) Then
                            Data.CAT_IMPERIAL = ""
                        Else
                            Data.CAT_IMPERIAL = CType(dRdr("CAT_IMPERIAL"), String)
                        End If
                        If IsDBNull(dRdr("IS_NUCLEAR")) Then
                            Data.IS_NUCLEAR = ""
                        Else
                            Data.IS_NUCLEAR = CType(dRdr("IS_NUCLEAR"), String)
                        End If
                        Data.B = CType(dRdr("B"), Double)
                        Data.T = CType(dRdr("T"), Double)
                        Return Data
                    End If

                    ' part not found in datatable or SQL string returned no rows
                    Dim strCurrentMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                    Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, strCurrentMethod, strArtNo, vbCrLf, cmd.CommandText))
                End Using
            End Using
        End Function

        ' Planet 2D FKN: BEWP11 Geometrieblatt Anschweißstutzen
        Public Function LiDB_GetType11(ByVal strArtNo As String) As TypeStructs.TYPE11

            ' Has the longest field list of the readers. Every numeric column must be present and
            ' non-null in the first row.
            Dim Data As TypeStructs.TYPE11

            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dRdr As DbDataReader = CreateDbDataReader(cmd)
                    If dRdr.Read() Then
                        Data.TypNr = CType(dRdr("TypNr"), String)
                        If IsDBNull(dRdr("CAT_METRIC")) Then
                            Data.CAT_METRIC = ""
                        Else
                            Data.CAT_METRIC = CType(dRdr("CAT_METRIC"), String)
                        End If
                        If IsDBNull(dRdr("CAT_IMPERIAL")) Then
                            Data.CAT_IMPERIAL = ""
                        Else
                            Data.CAT_IMPERIAL = CType(dRdr("CAT_IMPERIAL"), String)
                        End If
                        If IsDBNull(dRdr("IS_NUCLEAR")) Then
                            Data.IS_NUCLEAR = ""
                        Else
                            Data.IS_NUCLEAR = CType(dRdr("IS_NUCLEAR"), String)
                        End If
                        Data.a = CType(dRdr("a"), Double)
                        Data.l = CType(dRdr("l"), Double)
                        Data.DL = CType(dRdr("DL"), Double)
                        Data.DL1 = CType(dRdr("DL1"), Double)
                        Data.c = CType(dRdr("c"), Double)
                        Data.x = CType(dRdr("x"), Double)
                        Data.h = CType(dRdr("h"), Double)
                        Data.P = CType(dRdr("P"), Double)
                        Data.O = CType(dRdr("O"), Double)
                        Data.F = CType(dRdr("F"), Double)
                        Data.t1 = CType(dRdr("t1"), Double)
                        Data.e = CType(dRdr("e"), Double)
                        Data.d = CType(dRdr("d"), Double)
                        Data.g = CType(dRdr("g"), Double)
                        Data.m = CType(dRdr("m"), Double)
                        Data.z = CType(dRdr("z"), Double)
                        Return Data
                    End If

                    ' part not found in datatable or SQL string returned no rows
                    Dim strCurrentMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                    Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, strCurrentMethod, strArtNo, vbCrLf, cmd.CommandText))
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Chooses GetMaxTravelKH or GetMaxTravelFH from the type number and passes its fourth
        ''' character. For "7912155", the prefix is "79", characters five and six are "15", and the
        ''' fourth character is "2", so the KH function gets "2".
        ''' </summary>
        Public Function GetMaxTravel(ByVal TypNr As String) As Double
            'This function is used to calculate E-Maximum for individual type.
            Dim strKT As String = Mid(TypNr, 4, 1)

            ' A leading "1", or a "79" prefix with one of the listed two-character groups at
            ' position 5, selects the KH variant.
            If Left(TypNr, 1) = "1" Or _
                ((Left(TypNr, 2) = "79") And (Mid(TypNr, 5, 2) = "15" Or Mid(TypNr, 5, 2) = "25" _
                                                        Or Mid(TypNr, 5, 2) = "55" Or Mid(TypNr, 5, 2) = "75" Or Mid(TypNr, 5, 2) = "17" _
                                                        Or Mid(TypNr, 5, 2) = "27" Or Mid(TypNr, 5, 2) = "57" Or Mid(TypNr, 5, 2) = "67")) Then
                Return GetMaxTravelKH(strKT)
            ElseIf Left(TypNr, 1) = "2" Or _
            ((Left(TypNr, 2) = "79") And (Mid(TypNr, 5, 2) = "11" Or Mid(TypNr, 5, 2) = "21" _
                                                 Or Mid(TypNr, 5, 2) = "51" Or Mid(TypNr, 5, 2) = "61" Or Mid(TypNr, 5, 2) = "19" _
                                                 Or Mid(TypNr, 5, 2) = "29" Or Mid(TypNr, 5, 2) = "59" Or Mid(TypNr, 5, 2) = "69" _
                                                 Or Mid(TypNr, 5, 2) = "26" Or Mid(TypNr, 5, 2) = "76")) Then
                ' A leading "2", or a "79" prefix with one of this second set of groups, selects
                ' the FH variant.
                Return GetMaxTravelFH(strKT)
            Else
                ' Any other type number yields 0, so the second E value then equals E.
                Return 0
            End If
        End Function

    End Class

End Module
