' Reads one row per article number from the database and copies it into the TypeStructs structure
' of part types 56 through 63, with one function per structure. Every function gets its query text
' from strSqlSelect, runs it through CreateDbCommandObject and CreateDbDataReader, and uses only
' the first row the reader returns. The text columns CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR turn
' a database NULL into an empty string. TypNr and the numeric columns are converted without a NULL
' check. When no row comes back, each function throws EPart3DdataDB with its own name, the article
' and the SQL text; the two 57 functions also take an OD and pick the smallest stored OD at or
' above it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Data.Common
Imports FirebirdSql.Data.FirebirdClient

Partial Module GlobalDbVar

    '*************************************************************************************************
    '*************************************************************************************************
    '*************************************************************************************************
    '***** Part Libraries
    '*************************************************************************************************
    '*************************************************************************************************
    '*************************************************************************************************


    Partial Public MustInherit Class CustomPart3DdataDB
        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType56
        ' LiDB: DIN Flanschpassung Normreihe 1
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType56(ByVal strArtNo As String) As TypeStructs.TYPE56

            ' The command comes from strSqlSelect(strArtNo) alone, so the whole filter for the
            ' article lies in that text. The nested Using blocks dispose the reader first and then
            ' the command, whether the function leaves by the Return or by the Throw below.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    ' Read moves to the first row and returns False when the query matched
                    ' nothing. Only this one row is read, so extra rows for the same article are
                    ' ignored. Unless the query text orders them, which row comes first is up to
                    ' the database.
                    If rdr.Read Then
                        Dim type56 As New TypeStructs.TYPE56
                        ' TypNr has no DBNull check, unlike the three text columns below. CStr of
                        ' DBNull.Value raises an InvalidCastException, so a NULL TypNr ends the
                        ' call with that exception and not with EPart3DdataDB.
                        type56.TypNr = CStr(rdr.Item("TypNr"))
                        ' A NULL in CAT_METRIC, CAT_IMPERIAL or IS_NUCLEAR is stored as an empty
                        ' string. A caller therefore never gets Nothing from these three fields,
                        ' and a NULL reads the same as an empty stored text.
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type56.CAT_METRIC = "" Else type56.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type56.CAT_IMPERIAL = "" Else type56.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type56.IS_NUCLEAR = "" Else type56.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' The numeric columns go through CDbl with no NULL check, so a NULL in any
                        ' of them raises InvalidCastException. The lookup is by column name, so a
                        ' column the query does not return makes the reader fail at that line.
                        type56.d = CDbl(rdr.Item("d"))
                        type56.c = CDbl(rdr.Item("c"))
                        type56.B = CDbl(rdr.Item("B"))
                        type56.s = CDbl(rdr.Item("s"))
                        ' Returning from inside the Using blocks still disposes the reader and the
                        ' command before the caller gets the structure. The structure holds only
                        ' copied strings and doubles, so it keeps no link to the reader.
                        Return type56
                    Else
                        ' GetCurrentMethod gives this function's own name, here LiDB_GetType56.
                        ' Each copy of this block therefore reports its own function without a
                        ' written-out string.
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        ' With strArtNo "X1" the message reads "Function LiDB_GetType56: Part X1
                        ' not found in data table !", then a line break, then "SQL : " and the
                        ' command text in double quotes (Chr(34)). CommandText is read here while
                        ' the command is still inside its Using block.
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function

        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType56_91
        ' LiDB: DIN Rohre 2448
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType56_91(ByVal strArtNo As String) As TypeStructs.TYPE56_91

            ' Same query, reader and first-row steps as LiDB_GetType56; a missing row gives the
            ' same message with LiDB_GetType56_91 as the function name.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        ' TYPE56_91 gets only TypNr and the three text columns. No numeric column
                        ' is read, so any other fields of the structure keep the default values
                        ' New gives them.
                        Dim type56_91 As New TypeStructs.TYPE56_91
                        type56_91.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type56_91.CAT_METRIC = "" Else type56_91.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type56_91.CAT_IMPERIAL = "" Else type56_91.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type56_91.IS_NUCLEAR = "" Else type56_91.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))
                        ' The structure is returned only after all four assignments, so a NULL
                        ' TypNr throws before any value reaches the caller.
                        Return type56_91
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function


        '---------------------------------------------------------------------------------------------------------------
        ' LiDB_GetType57_11
        ' LiDB: DIN Rohrbögen; 2616 / 2617
        '---------------------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType57_11(ByVal strArtNo As String, _
                                          ByVal currentOD As Double) As TypeStructs.TYPE57_11

            ' Arg "currentOD": supports db records per article having multiple rows only distinguishing between each other by the OD field in their range
            Dim tmpSql As String = strSqlSelect(strArtNo) + " and OD >= " + Replace(currentOD, ",", ".") + " order by OD"
            ' The tmpSql above adds to the text from strSqlSelect, so that text must end in a
            ' condition that " and OD >= ..." can extend. currentOD becomes text through the
            ' current culture, and Replace turns a decimal comma into the point SQL expects: 114,3
            ' becomes 114.3. The rows come smallest OD first.
            Using sqlCmd As DbCommand = CreateDbCommandObject(tmpSql)
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    ' Only the first row the reader yields is used: of several rows of the article
                    ' with OD >= currentOD, the one with the smallest OD. A currentOD above every
                    ' stored OD leaves no row and ends in the not-found exception.
                    If rdr.Read Then
                        ' OD and the values below all come from the one row the OD condition
                        ' selected, so they always belong together.
                        Dim type57_11 As New TypeStructs.TYPE57_11
                        type57_11.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type57_11.CAT_METRIC = "" Else type57_11.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type57_11.CAT_IMPERIAL = "" Else type57_11.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type57_11.IS_NUCLEAR = "" Else type57_11.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' OD is read back from the row and not copied from currentOD, so it can be
                        ' larger than the argument. With currentOD 100 and stored ODs 88.9 and
                        ' 114.3, the query keeps only 114.3 and the structure gets 114.3.
                        type57_11.OD = CDbl(rdr.Item("OD"))
                        type57_11.e = CDbl(rdr.Item("e"))
                        type57_11.B = CDbl(rdr.Item("B"))
                        type57_11.t = CDbl(rdr.Item("t"))
                        type57_11.a = CDbl(rdr.Item("a"))

                        Return type57_11
                    Else
                        ' This branch covers both an unknown article and a currentOD above every
                        ' OD stored for it. The message shows the full SQL with the appended OD
                        ' condition, so the compared value is visible.
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function

        '---------------------------------------------------------------------------------------------------------------
        ' LiDB_GetType57_12
        ' LiDB: DIN Rohrbögen; 2605
        '---------------------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType57_12(ByVal strArtNo As String, _
                                          ByVal currentOD As Double) As TypeStructs.TYPE57_12

            ' Arg "currentOD": supports db records per article having multiple rows only distinguishing between each other by the OD field in their range
            Dim tmpSql As String = strSqlSelect(strArtNo) + " and OD >= " + Replace(currentOD, ",", ".") + " order by OD"

            ' Example for the query above: with stored rows at OD 48.3, 60.3 and 76.1, currentOD
            ' 60.3 gets the 60.3 row because the test is >=. currentOD 50 also gets 60.3, and
            ' currentOD 80 leaves no row.
            Using sqlCmd As DbCommand = CreateDbCommandObject(tmpSql)
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    ' Only the first matching row is used. With several rows at or above
                    ' currentOD, the one with the smallest OD is taken, and with none the
                    ' not-found exception is raised.
                    If rdr.Read Then
                        ' From here the steps match LiDB_GetType57_11 field for field, filling
                        ' TYPE57_12.
                        Dim type57_12 As New TypeStructs.TYPE57_12
                        type57_12.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type57_12.CAT_METRIC = "" Else type57_12.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type57_12.CAT_IMPERIAL = "" Else type57_12.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type57_12.IS_NUCLEAR = "" Else type57_12.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' As in LiDB_GetType57_11, OD is the stored value of the chosen row, and
                        ' e, B, t and a come from that same row.
                        type57_12.OD = CDbl(rdr.Item("OD"))
                        type57_12.e = CDbl(rdr.Item("e"))
                        type57_12.B = CDbl(rdr.Item("B"))
                        type57_12.t = CDbl(rdr.Item("t"))
                        type57_12.a = CDbl(rdr.Item("a"))

                        Return type57_12
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function


        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType58_12
        ' LiDB: DIN Rohranschweissenden 3239, Reihe 1+2
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType58_12(ByVal strArtNo As String) As TypeStructs.TYPE58_12

            ' LiDB_GetType58_12 and LiDB_GetType58_3456 below read the same five numeric columns,
            ' Emin, Emax, Dxs, a and t. They differ in the structure they fill and the function
            ' name in the error message.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        ' The structure is a local and is returned only at the end, so a failing
                        ' column leaves the caller with the exception alone.
                        Dim type58_12 As New TypeStructs.TYPE58_12
                        type58_12.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type58_12.CAT_METRIC = "" Else type58_12.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type58_12.CAT_IMPERIAL = "" Else type58_12.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type58_12.IS_NUCLEAR = "" Else type58_12.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' Emin and Emax are copied as stored. Nothing here checks how they relate
                        ' to each other, so any such rule must already hold in the data.
                        type58_12.Emin = CDbl(rdr.Item("Emin"))
                        type58_12.Emax = CDbl(rdr.Item("Emax"))
                        type58_12.Dxs = CDbl(rdr.Item("Dxs"))
                        type58_12.a = CDbl(rdr.Item("a"))
                        type58_12.t = CDbl(rdr.Item("t"))
                        Return type58_12
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function
        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType58_3456
        ' LiDB: DIN Rohranschweissenden 3239, Reihe 3+4+5+6
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType58_3456(ByVal strArtNo As String) As TypeStructs.TYPE58_3456

            ' Same steps as LiDB_GetType58_12. A NULL in Emin, Emax, Dxs, a or t raises
            ' InvalidCastException from CDbl before the structure is returned.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        ' The same column reads as in LiDB_GetType58_12 fill TYPE58_3456 here.
                        Dim type58_3456 As New TypeStructs.TYPE58_3456
                        type58_3456.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type58_3456.CAT_METRIC = "" Else type58_3456.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type58_3456.CAT_IMPERIAL = "" Else type58_3456.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type58_3456.IS_NUCLEAR = "" Else type58_3456.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        type58_3456.Emin = CDbl(rdr.Item("Emin"))
                        type58_3456.Emax = CDbl(rdr.Item("Emax"))
                        type58_3456.Dxs = CDbl(rdr.Item("Dxs"))
                        type58_3456.a = CDbl(rdr.Item("a"))
                        type58_3456.t = CDbl(rdr.Item("t"))
                        Return type58_3456
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function
        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType60
        ' LiDB: DIN Rohrmuffen 2999 + 2999-2
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType60(ByVal strArtNo As String) As TypeStructs.TYPE60

            ' The first row for the article is used, and a missing row throws EPart3DdataDB with
            ' LiDB_GetType60 in the message.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        Dim type60 As New TypeStructs.TYPE60
                        type60.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type60.CAT_METRIC = "" Else type60.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type60.CAT_IMPERIAL = "" Else type60.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type60.IS_NUCLEAR = "" Else type60.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' The columns are read in the order g, e, x, c, d, F. The first of them
                        ' that is NULL or not returned stops the call with an exception, and
                        ' type60 is returned only after the last assignment, so no partly filled
                        ' structure reaches the caller.
                        type60.g = CDbl(rdr.Item("g"))
                        type60.e = CDbl(rdr.Item("e"))
                        type60.x = CDbl(rdr.Item("x"))
                        type60.c = CDbl(rdr.Item("c"))
                        type60.d = CDbl(rdr.Item("d"))
                        type60.F = CDbl(rdr.Item("F"))
                        Return type60
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function

        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType61
        ' LiDB: DIN Rohr-Strömungsrohre 3419-1
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType61(ByVal strArtNo As String) As TypeStructs.TYPE61

            ' Like the other functions without an OD argument, this one adds no condition of its
            ' own; the whole filter comes from strSqlSelect(strArtNo).
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        Dim type61 As New TypeStructs.TYPE61
                        type61.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type61.CAT_METRIC = "" Else type61.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type61.CAT_IMPERIAL = "" Else type61.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type61.IS_NUCLEAR = "" Else type61.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' Nine numeric columns are copied, the most of any function in this
                        ' module. Each one must be present and non-NULL in the row for the call to
                        ' succeed.
                        type61.D1 = CDbl(rdr.Item("D1"))
                        type61.k = CDbl(rdr.Item("k"))
                        type61.F = CDbl(rdr.Item("F"))
                        type61.L1 = CDbl(rdr.Item("L1"))
                        type61.a = CDbl(rdr.Item("a"))
                        type61.x = CDbl(rdr.Item("x"))
                        type61.e = CDbl(rdr.Item("e"))
                        type61.c = CDbl(rdr.Item("c"))
                        type61.g = CDbl(rdr.Item("g"))
                        Return type61
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function
        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType62
        ' LiDB: DIN Reduzierstück 3468
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType62(ByVal strArtNo As String) As TypeStructs.TYPE62

            ' Same pattern again: the first row is used and a missing row raises EPart3DdataDB
            ' naming LiDB_GetType62.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        Dim type62 As New TypeStructs.TYPE62
                        type62.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type62.CAT_METRIC = "" Else type62.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type62.CAT_IMPERIAL = "" Else type62.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type62.IS_NUCLEAR = "" Else type62.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' Only a, B and x are read as numbers for TYPE62, the fewest numeric
                        ' columns of these functions.
                        type62.a = CDbl(rdr.Item("a"))
                        type62.B = CDbl(rdr.Item("B"))
                        type62.x = CDbl(rdr.Item("x"))
                        Return type62
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function
        '--------------------------------------------------------------------------------------------------
        ' LiDB_GetType63
        ' LiDB: DIN Blindflansche 2527
        '--------------------------------------------------------------------------------------------------
        Public Function LiDB_GetType63(ByVal strArtNo As String) As TypeStructs.TYPE63

            ' The query, first-row rule and not-found handling are the same as in LiDB_GetType56.
            Using sqlCmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using rdr As DbDataReader = CreateDbDataReader(sqlCmd)

                    If rdr.Read Then
                        Dim type63 As New TypeStructs.TYPE63
                        type63.TypNr = CStr(rdr.Item("TypNr"))
                        If IsDBNull(rdr.Item("CAT_METRIC")) Then type63.CAT_METRIC = "" Else type63.CAT_METRIC = CStr(rdr.Item("CAT_METRIC"))
                        If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then type63.CAT_IMPERIAL = "" Else type63.CAT_IMPERIAL = CStr(rdr.Item("CAT_IMPERIAL"))
                        If IsDBNull(rdr.Item("IS_NUCLEAR")) Then type63.IS_NUCLEAR = "" Else type63.IS_NUCLEAR = CStr(rdr.Item("IS_NUCLEAR"))

                        ' M, G, S, H and Gew reach the structure through CDbl. If the provider
                        ' hands any of them over as text, CDbl parses that text with the current
                        ' culture.
                        type63.M = CDbl(rdr.Item("M"))
                        type63.G = CDbl(rdr.Item("G"))
                        type63.S = CDbl(rdr.Item("S"))
                        type63.H = CDbl(rdr.Item("H"))
                        ' Gew is read like the other four columns, with no NULL check, so a NULL
                        ' here also ends the call with InvalidCastException.
                        type63.Gew = CDbl(rdr.Item("Gew"))
                        Return type63
                    Else
                        Dim Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
                        ' The message has the same shape as in LiDB_GetType56, with LiDB_GetType63
                        ' as the function name and the command text in quotes on the second line.
                        Throw New EPart3DdataDB("Function " & Name & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                                          "SQL : " & Chr(34) & sqlCmd.CommandText & Chr(34))
                    End If
                End Using
            End Using

        End Function

    End Class

End Module
