' Reads catalogue rows for part types 44, 44.5, 45, 46, 48, 49.0 and 49.1 from the parts database
' and copies their columns into the matching TypeStructs structures. Every function gets its base
' query from strSqlSelect for the part number, then runs it through CreateDbCommandObject and
' CreateDbDataReader inside nested Using blocks. In all of them, DBNull in CAT_METRIC,
' CAT_IMPERIAL and IS_NUCLEAR becomes an empty string, while the other columns are assigned
' without a null check. Types 44, 44.5, 49.0 and 49.1 take the first returned row. Types 45, 46
' and 48 add a length filter and keep the row with the smallest l that is not below the requested
' length. Every function throws EPart3DdataDB, carrying the method name, part number and SQL text,
' when the query returns no row.
Imports System.Data.Common
Imports System.Reflection
Imports Autodesk.ProcessPower.PnP3dDataLinks
Imports DRALAVIK.Velvavex4Plant3D.SupportClasses
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml.XPath
Imports Autodesk.ProcessPower.PnP3dObjects
Imports System.Globalization

Partial Module GlobalDbVar
    Partial MustInherit Class CustomPart3DdataDB

        ''' <summary>
        ''' Returns the first row the base query yields for strArtNo; any further rows are not read.
        ''' Only the three catalogue/flag columns are null-checked, so the dimension columns from DA
        ''' to GT are converted straight to whatever types TYPE44 declares.
        ''' </summary>
        Public Function LiDB_GetType44(ByVal strArtNo As String) As TypeStructs.TYPE44

            Dim ltype44 As TypeStructs.TYPE44
            ' The Using blocks dispose the reader and then the command on every exit path,
            ' including the Return inside the If and the Throw in the Else branch.
            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    ' Read is False when the query produced no row, which sends control to the
                    ' Else branch that throws.
                    If dbDataReader.Read Then
                        ltype44.TypNr = dbDataReader("TypNr")
                        ' Mapping DBNull to "" means callers can treat CAT_METRIC as an ordinary
                        ' string and never have to test it for DBNull.
                        If IsDBNull(dbDataReader("CAT_METRIC")) Then
                            ltype44.CAT_METRIC = ""
                        Else
                            ltype44.CAT_METRIC = dbDataReader("CAT_METRIC")
                        End If
                        If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                            ltype44.CAT_IMPERIAL = ""
                        Else
                            ltype44.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                        End If
                        If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                            ltype44.IS_NUCLEAR = ""
                        Else
                            ltype44.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                        End If
                        ' From here on the columns have no DBNull check, so the row must hold a
                        ' value in each of these columns for the assignment to convert.
                        ltype44.DA = dbDataReader("DA")
                        ltype44.e = dbDataReader("e")
                        ltype44.a = dbDataReader("a")
                        ltype44.BE = dbDataReader("BE")
                        ltype44.h = dbDataReader("h")
                        ltype44.d = dbDataReader("d")
                        ltype44.c = dbDataReader("c")
                        ltype44.B = dbDataReader("B")
                        ltype44.F = dbDataReader("F")
                        ltype44.s = dbDataReader("s")
                        ltype44.t = dbDataReader("t")
                        ltype44.D1 = dbDataReader("D1")
                        ltype44.GT = dbDataReader("GT")
                        ' Returning from inside the Using blocks still disposes both objects
                        ' before control reaches the caller.
                        Return ltype44
                    Else
                        ' Sets the function result to the default structure, but the Throw on the
                        ' next line means the caller gets the exception instead of this value.
                        LiDB_GetType44 = Nothing
                        ' The message comes from a resource format string with four arguments: the
                        ' method name, the part number, a line break and the executed SQL. The
                        ' other functions in this file build the same information by concatenating
                        ' English text.
                        Throw (New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, MethodBase.GetCurrentMethod().Name, strArtNo, vbNewLine, dbCommand.CommandText)))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Same first-row read as LiDB_GetType44, but it fills the TYPE44_5 fields, which use a
        ''' larger, different set of dimension columns from e through b3.
        ''' </summary>
        Public Function LiDB_GetType44_5(ByVal strArtNo As String) As TypeStructs.TYPE44_5

            Dim ltype44_5 As TypeStructs.TYPE44_5
            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    If dbDataReader.Read Then
                        ltype44_5.TypNr = dbDataReader("TypNr")
                        If IsDBNull(dbDataReader("CAT_METRIC")) Then
                            ltype44_5.CAT_METRIC = ""
                        Else
                            ltype44_5.CAT_METRIC = dbDataReader("CAT_METRIC")
                        End If
                        If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                            ltype44_5.CAT_IMPERIAL = ""
                        Else
                            ltype44_5.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                        End If
                        If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                            ltype44_5.IS_NUCLEAR = ""
                        Else
                            ltype44_5.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                        End If
                        ' None of the dimension columns below is null-checked, so a DBNull in any
                        ' of them reaches the struct assignment unchanged.
                        ltype44_5.e = dbDataReader("e")
                        ltype44_5.a1 = dbDataReader("a1")
                        ltype44_5.b1 = dbDataReader("b1")
                        ltype44_5.C1 = dbDataReader("C1")
                        ltype44_5.f1 = dbDataReader("f1")
                        ltype44_5.G1 = dbDataReader("G1")
                        ltype44_5.k1 = dbDataReader("k1")
                        ltype44_5.Q1 = dbDataReader("Q1")
                        ltype44_5.U1 = dbDataReader("U1")
                        ltype44_5.s = dbDataReader("s")
                        ltype44_5.n2 = dbDataReader("n2")
                        ltype44_5.s1 = dbDataReader("s1")
                        ltype44_5.s2 = dbDataReader("s2")
                        ltype44_5.A4 = dbDataReader("A4")
                        ltype44_5.B4 = dbDataReader("B4")
                        ltype44_5.C4 = dbDataReader("C4")
                        ltype44_5.D4 = dbDataReader("D4")
                        ltype44_5.e4 = dbDataReader("e4")
                        ltype44_5.f4 = dbDataReader("f4")
                        ltype44_5.t = dbDataReader("t")
                        ltype44_5.A5 = dbDataReader("A5")
                        ltype44_5.C5 = dbDataReader("C5")
                        ltype44_5.D5 = dbDataReader("D5")
                        ltype44_5.E5 = dbDataReader("E5")
                        ltype44_5.f5 = dbDataReader("f5")
                        ltype44_5.s3 = dbDataReader("s3")
                        ltype44_5.DB4 = dbDataReader("DB4")
                        ltype44_5.D1 = dbDataReader("D1")
                        ltype44_5.B2 = dbDataReader("B2")
                        ltype44_5.b3 = dbDataReader("b3")
                        Return ltype44_5
                    Else
                        LiDB_GetType44_5 = Nothing
                        ' The SQL text is placed in double quotes in the message, so leading or
                        ' trailing spaces in the query stay visible.
                        Throw (New EPart3DdataDB("Function " & MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & dbCommand.CommandText & """"))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Picks, among the rows for strArtNo, the one with the smallest l that is at least
        ''' CurrentLdim. Example: rows with l = 200, 150 and 300 and CurrentLdim = 140. 200 is below
        ''' 999999 and is taken, 150 is below 200 and is taken, and 300 is not below 150 and is
        ''' skipped. The result carries l = 150 together with that row's other columns.
        ''' </summary>
        Public Function LiDB_GetType45(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE45

            Dim ftype45 As TypeStructs.TYPE45
            ' The starting value acts as an upper bound for the search. Because the comparison
            ' below is strict, a row whose l is 999999 or more can never be selected.
            ftype45.l = 999999 ' Value for this part
            Dim strSqlSet As String
            Dim Lfound As Boolean = False
            ' Formatting with the invariant culture keeps a dot as the decimal separator, so 12.5
            ' becomes "12.5" even under a culture that would write "12,5" and break the SQL. L*1
            ' makes the database compare L numerically.
            strSqlSet = strSqlSelect(strArtNo) & " and ( (L*1) >= " & CurrentLdim.ToString(CultureInfo.InvariantCulture) & ")"

            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSet)
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    ' Every row that passes the SQL filter is read, because the smallest
                    ' qualifying l is found here in code rather than by the query.
                    While dbDataReader.Read
                        ' The flag is set for any returned row, even when the If below never
                        ' matches. In that case the returned struct keeps the starting l and the
                        ' default values of its other fields.
                        Lfound = True
                        ' The code repeats the SQL length condition on the value read back. VB's
                        ' And evaluates both comparisons, each against the Object value taken from
                        ' the reader.
                        If (ftype45.l > dbDataReader("l")) And (dbDataReader("l") >= CurrentLdim) Then
                            ' All fields below are overwritten together, so the result always
                            ' describes one single row: the best one seen so far.
                            ftype45.l = dbDataReader("l")
                            ftype45.TypNr = dbDataReader("TypNr")
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                ftype45.CAT_METRIC = ""
                            Else
                                ftype45.CAT_METRIC = dbDataReader("CAT_METRIC")
                            End If
                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                ftype45.CAT_IMPERIAL = ""
                            Else
                                ftype45.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                            End If
                            If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                                ftype45.IS_NUCLEAR = ""
                            Else
                                ftype45.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                            End If
                            ftype45.c = dbDataReader("c")
                            ftype45.a = dbDataReader("a")
                            ftype45.D2 = dbDataReader("D2")
                            ftype45.D1 = dbDataReader("D1")
                            ftype45.y = dbDataReader("y")
                            ftype45.x = dbDataReader("x")
                            ftype45.F = dbDataReader("F")
                            ftype45.s = dbDataReader("s")
                            ftype45.e = dbDataReader("e")
                            ftype45.B = dbDataReader("B")
                        End If
                    End While
                    ' The best row is stored as the result before the found check, so it is what
                    ' the function returns when at least one row came back.
                    LiDB_GetType45 = ftype45
                    ' Throws only when the filtered query returned no rows at all, meaning no
                    ' length for this part reaches CurrentLdim.
                    If Lfound = False Then
                        LiDB_GetType45 = Nothing
                        Throw (New EPart3DdataDB("Function " & MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & dbCommand.CommandText & """"))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Uses the same smallest-qualifying-length search as LiDB_GetType45, filling TYPE46, but
        ''' with 99999 as the starting bound. Rows with l of 99999 or more are therefore never
        ''' selected here.
        ''' </summary>
        Public Function LiDB_GetType46(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE46

            Dim ftype46 As TypeStructs.TYPE46
            ftype46.l = 99999 ' Value for this part
            Dim strSqlSet As String
            Dim Lfound As Boolean = False
            ' Same invariant-culture length filter as in LiDB_GetType45. The different spacing
            ' inside the parentheses does not change the query.
            strSqlSet = strSqlSelect(strArtNo) & " and ((L*1) >= " & CurrentLdim.ToString(CultureInfo.InvariantCulture) & ")"

            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSet)
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    While dbDataReader.Read
                        Lfound = True
                        ' With rows l = 80 and 60 and CurrentLdim = 50, the row with 80 is taken
                        ' first and then replaced by the row with 60. A later row with l = 60
                        ' would not replace it, because the check is strictly smaller.
                        If (ftype46.l > dbDataReader("l")) And (dbDataReader("l") >= CurrentLdim) Then
                            ftype46.l = dbDataReader("l")
                            ftype46.TypNr = dbDataReader("TypNr")
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                ftype46.CAT_METRIC = ""
                            Else
                                ftype46.CAT_METRIC = dbDataReader("CAT_METRIC")
                            End If
                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                ftype46.CAT_IMPERIAL = ""
                            Else
                                ftype46.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                            End If
                            If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                                ftype46.IS_NUCLEAR = ""
                            Else
                                ftype46.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                            End If
                            ' Assigns l again from the same column of the same row, so the value
                            ' set above does not change.
                            ftype46.l = dbDataReader("l")
                            ftype46.a = dbDataReader("a")
                            ftype46.c = dbDataReader("c")
                            ftype46.B = dbDataReader("B")
                            ftype46.s1 = dbDataReader("s1")
                            ftype46.s = dbDataReader("s")
                            ftype46.n = dbDataReader("n")
                            ftype46.F = dbDataReader("F")
                            ftype46.d = dbDataReader("d")
                            ftype46.r = dbDataReader("r")
                            ftype46.PL = dbDataReader("PL")
                            ftype46.SP = dbDataReader("SP")
                        End If
                    End While
                    ' The result is set here and then returned when the loop has seen at least one
                    ' row.
                    LiDB_GetType46 = ftype46
                    ' No rows from the filtered query means no variant of this part is long
                    ' enough, and the exception is raised.
                    If Lfound = False Then
                        LiDB_GetType46 = Nothing
                        Throw (New EPart3DdataDB("Function " & MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & dbCommand.CommandText & """"))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Uses the same smallest-qualifying-length search as LiDB_GetType46, including the 99999
        ''' starting bound, and fills the TYPE48 field set, which has D4 instead of PL and SP.
        ''' </summary>
        Public Function LiDB_GetType48(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE48

            Dim ftype48 As TypeStructs.TYPE48
            ftype48.l = 99999 ' Value for this part
            Dim strSqlSet As String
            Dim Lfound As Boolean = False
            ' The requested length is written into the SQL with the invariant culture, just as in
            ' the other length-filtered functions.
            strSqlSet = strSqlSelect(strArtNo) & " and ( (L*1) >= " & CurrentLdim.ToString(CultureInfo.InvariantCulture) & ")"

            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSet)
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    While dbDataReader.Read
                        Lfound = True
                        ' A row replaces the current choice only if its l is strictly smaller and
                        ' still at least CurrentLdim. When several rows share the same l, the
                        ' first of them is kept.
                        If (ftype48.l > dbDataReader("l")) And (dbDataReader("l") >= CurrentLdim) Then
                            ftype48.l = dbDataReader("l")
                            ftype48.TypNr = dbDataReader("TypNr")
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                ftype48.CAT_METRIC = ""
                            Else
                                ftype48.CAT_METRIC = dbDataReader("CAT_METRIC")
                            End If
                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                ftype48.CAT_IMPERIAL = ""
                            Else
                                ftype48.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                            End If
                            If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                                ftype48.IS_NUCLEAR = ""
                            Else
                                ftype48.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                            End If
                            ftype48.a = dbDataReader("a")
                            ftype48.c = dbDataReader("c")
                            ftype48.B = dbDataReader("B")
                            ftype48.s1 = dbDataReader("s1")
                            ftype48.D4 = dbDataReader("D4")
                            ftype48.s = dbDataReader("s")
                            ftype48.n = dbDataReader("n")
                            ftype48.F = dbDataReader("F")
                            ftype48.d = dbDataReader("d")
                            ftype48.r = dbDataReader("r")
                        End If
                    End While
                    ' Whatever row was last accepted by the If above is returned once the reader
                    ' is exhausted.
                    LiDB_GetType48 = ftype48
                    ' The exception is thrown inside the Using blocks, so the reader and command
                    ' are still disposed.
                    If Lfound = False Then
                        LiDB_GetType48 = Nothing
                        Throw (New EPart3DdataDB("Function " & MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & dbCommand.CommandText & """"))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' First-row read like LiDB_GetType44, for the small TYPE49_0 column set A, B, C, t and a1.
        ''' </summary>
        Public Function LiDB_GetType49_0(ByVal strArtNo As String) As TypeStructs.TYPE49_0

            Dim ltype49_0 As TypeStructs.TYPE49_0
            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    If dbDataReader.Read Then
                        ltype49_0.TypNr = dbDataReader("TypNr")
                        If IsDBNull(dbDataReader("CAT_METRIC")) Then
                            ltype49_0.CAT_METRIC = ""
                        Else
                            ltype49_0.CAT_METRIC = dbDataReader("CAT_METRIC")
                        End If
                        If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                            ltype49_0.CAT_IMPERIAL = ""
                        Else
                            ltype49_0.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                        End If
                        If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                            ltype49_0.IS_NUCLEAR = ""
                        Else
                            ltype49_0.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                        End If
                        ' These five columns are assigned without a DBNull check, unlike the three
                        ' catalogue columns above.
                        ltype49_0.A = dbDataReader("A")
                        ltype49_0.B = dbDataReader("B")
                        ltype49_0.C = dbDataReader("C")
                        ltype49_0.t = dbDataReader("t")
                        ltype49_0.a1 = dbDataReader("a1")
                        Return ltype49_0
                    Else
                        ' The default value set here never reaches the caller, because the
                        ' exception follows immediately.
                        LiDB_GetType49_0 = Nothing
                        Throw (New EPart3DdataDB("Function " & MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & dbCommand.CommandText & """"))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' First-row read for TYPE49_1. Although it has an l column, this function does no length
        ''' search: l is copied as stored from whichever row the query returns first.
        ''' </summary>
        Public Function LiDB_GetType49_1(ByVal strArtNo As String) As TypeStructs.TYPE49_1

            Dim ltype49_1 As TypeStructs.TYPE49_1
            Using dbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(dbCommand)
                    If dbDataReader.Read Then
                        ltype49_1.TypNr = dbDataReader("TypNr")
                        If IsDBNull(dbDataReader("CAT_METRIC")) Then
                            ltype49_1.CAT_METRIC = ""
                        Else
                            ltype49_1.CAT_METRIC = dbDataReader("CAT_METRIC")
                        End If
                        If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                            ltype49_1.CAT_IMPERIAL = ""
                        Else
                            ltype49_1.CAT_IMPERIAL = dbDataReader("CAT_IMPERIAL")
                        End If
                        If (IsDBNull(dbDataReader("IS_NUCLEAR"))) Then
                            ltype49_1.IS_NUCLEAR = ""
                        Else
                            ltype49_1.IS_NUCLEAR = dbDataReader("IS_NUCLEAR")
                        End If
                        ltype49_1.a = dbDataReader("a")
                        ltype49_1.B = dbDataReader("B")
                        ltype49_1.s = dbDataReader("s")
                        ltype49_1.c = dbDataReader("c")
                        ltype49_1.D2 = dbDataReader("D2")
                        ltype49_1.e = dbDataReader("e")
                        ltype49_1.F = dbDataReader("F")
                        ' l is taken straight from the first row, with no comparison against a
                        ' requested length as in the type 45, 46 and 48 functions.
                        ltype49_1.l = dbDataReader("l")
                        ltype49_1.n = dbDataReader("n")
                        ltype49_1.O = dbDataReader("O")
                        ltype49_1.h = dbDataReader("h")
                        Return ltype49_1
                    Else
                        ' When the part number has no row, the caller receives EPart3DdataDB with
                        ' the method name, part number and SQL instead of a result.
                        LiDB_GetType49_1 = Nothing
                        Throw (New EPart3DdataDB("Function " & MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & dbCommand.CommandText & """"))
                    End If
                End Using
            End Using
        End Function

    End Class
End Module
