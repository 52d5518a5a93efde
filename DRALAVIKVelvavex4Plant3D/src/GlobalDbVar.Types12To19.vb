' Maps travel-range codes to millimetre limits and loads one catalogue row per article number into
' typed records for several part types. Each of the six loaders builds a command from
' strSqlSelect(strArtNo) and opens a reader on it. It copies named columns from the first row into
' a fresh record, or throws EPart3DdataDB when no row comes back. In every loader, nulls in
' CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR become empty strings. A null in Sonderform-GRADE becomes
' 0. The remaining columns are assigned without null checks. A few fields are computed rather than
' read: O from k2 and k1, and count from Z and N for rows of the TYP16_9 table.
Imports System.Data.Common

Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB
        ''' <summary>
        ''' Looks up the millimetre value of table D-8 for a travel code passed as text "1" to "7".
        ''' Matching is exact string equality, so "4" gives 450, while " 4", "04" or Nothing fall
        ''' through to the Else branch.
        ''' </summary>
        Public Function GetMaxTravelKH(ByVal TravelRange As String) As Double
            'table D-8
            ' -----------------
            ' Travel  |  mm
            ' -----------------
            '    1    |  75
            '    2    |  150
            '    3    |  300
            '    4    |  450
            '    5    |  600
            '    6    |  750
            '    7    |  900
            ' -----------------

            If TravelRange = "1" Then
                GetMaxTravelKH = 75
            ElseIf TravelRange = "2" Then
                GetMaxTravelKH = 150
            ElseIf TravelRange = "3" Then
                GetMaxTravelKH = 300
            ElseIf TravelRange = "4" Then
                GetMaxTravelKH = 450
            ElseIf TravelRange = "5" Then
                GetMaxTravelKH = 600
            ElseIf TravelRange = "6" Then
                GetMaxTravelKH = 750
            ElseIf TravelRange = "7" Then
                GetMaxTravelKH = 900
            Else
                ' No table entry is 0, so a 0 result marks an unrecognised code and not a real
                ' travel. Callers that divide by or scale with this value need to check for it.
                GetMaxTravelKH = 0 'bei fehler 0 zurück geben
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Same lookup for table D-10, which only has codes "1" to "5". Code "3" gives 200. Codes
        ''' "6" and "7" are valid for GetMaxTravelKH but return 0 here.
        ''' </summary>
        Public Function GetMaxTravelFH(ByVal TravelRange As String) As Double
            'table D-10
            ' -----------------
            ' Travel  |  in mm
            ' -----------------
            '    1    |  50
            '    2    |  100
            '    3    |  200
            '    4    |  300
            '    5    |  400
            ' -----------------

            If TravelRange = "1" Then
                GetMaxTravelFH = 50
            ElseIf TravelRange = "2" Then
                GetMaxTravelFH = 100
            ElseIf TravelRange = "3" Then
                GetMaxTravelFH = 200
            ElseIf TravelRange = "4" Then
                GetMaxTravelFH = 300
            ElseIf TravelRange = "5" Then
                GetMaxTravelFH = 400
            Else
                ' As in GetMaxTravelKH, 0 is the only value that signals an unknown code.
                GetMaxTravelFH = 0 'bei fehler 0 zurück geben
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Reads the catalogue row for strArtNo into a TYPE12_9 record. Only the first row the
        ''' query returns is used, and any further matching rows are ignored.
        ''' </summary>
        Public Function LiDB_GetType12_9(ByVal strArtNo As String) As TypeStructs.TYPE12_9
            Dim TYPE12_9_ As TypeStructs.TYPE12_9
            ' The SQL text depends only on the article number through strSqlSelect. The command is
            ' created before the Using block so the not-found message below can still read its
            ' CommandText. The nested Using blocks dispose the reader first and then the command.
            Dim cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        ' TypNr and the dimension columns are assigned directly, unlike the three
                        ' text columns that are null-checked below.
                        TYPE12_9_.TypNr = dr("TypNr")
                        '========================================
                        If IsDBNull(dr("CAT_METRIC")) Then
                            ' A null catalogue number is stored as an empty string, so later
                            ' string handling always gets a value. The same substitution is done
                            ' for CAT_IMPERIAL and IS_NUCLEAR in every loader here.
                            TYPE12_9_.CAT_METRIC = ""
                        Else
                            TYPE12_9_.CAT_METRIC = dr("CAT_METRIC")
                        End If
                        '========================================
                        If IsDBNull(dr("CAT_IMPERIAL")) Then
                            TYPE12_9_.CAT_IMPERIAL = ""
                        Else
                            TYPE12_9_.CAT_IMPERIAL = dr("CAT_IMPERIAL")
                        End If
                        '========================================
                        If IsDBNull(dr("IS_NUCLEAR")) Then
                            TYPE12_9_.IS_NUCLEAR = ""
                        Else
                            TYPE12_9_.IS_NUCLEAR = dr("IS_NUCLEAR")
                        End If
                        '========================================
                        TYPE12_9_.l = dr("l")
                        TYPE12_9_.B = dr("B")
                        TYPE12_9_.w = dr("w")
                        TYPE12_9_.r = dr("r")
                        TYPE12_9_.s = dr("s")
                        TYPE12_9_.D2 = dr("D2")
                        TYPE12_9_.y = dr("y")
                        TYPE12_9_.n = dr("n")
                        TYPE12_9_.x = dr("x")
                        ' Returning from inside both Using blocks still disposes the reader and
                        ' the command before the caller gets the record.
                        Return TYPE12_9_
                    Else
                        ' The message is built from the running method's name, the article number,
                        ' a line break and the executed SQL. Because GetCurrentMethod is used,
                        ' each loader reports its own name without a hard-coded string.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, System.Reflection.MethodInfo.GetCurrentMethod.Name, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Fills a TYPE16_15 record from a row that may come from one of several tables. The shared
        ''' columns e, a1, F, b1, t, k, l and s are always read. The extra columns are read only
        ''' when TableName(strArtNo) is "TYP16_9".
        ''' </summary>
        Public Function LiDB_GetType16_15(ByVal strArtNo As String) As TypeStructs.TYPE16_15
            Dim TYPE16_15_ As TypeStructs.TYPE16_15
            Dim cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        ' Shared identification and catalogue columns, handled the same way as in
                        ' the other loaders.
                        TYPE16_15_.TypNr = dr("TypNr")
                        '========================================
                        If IsDBNull(dr("CAT_METRIC")) Then
                            TYPE16_15_.CAT_METRIC = ""
                        Else
                            TYPE16_15_.CAT_METRIC = dr("CAT_METRIC")
                        End If
                        '========================================
                        If IsDBNull(dr("CAT_IMPERIAL")) Then
                            TYPE16_15_.CAT_IMPERIAL = ""
                        Else
                            TYPE16_15_.CAT_IMPERIAL = dr("CAT_IMPERIAL")
                        End If
                        '========================================
                        If IsDBNull(dr("IS_NUCLEAR")) Then
                            TYPE16_15_.IS_NUCLEAR = ""
                        Else
                            TYPE16_15_.IS_NUCLEAR = dr("IS_NUCLEAR")
                        End If
                        '========================================
                        TYPE16_15_.e = dr("e")
                        TYPE16_15_.a1 = dr("a1")
                        TYPE16_15_.F = dr("F")
                        TYPE16_15_.b1 = dr("b1")
                        TYPE16_15_.t = dr("t")
                        TYPE16_15_.k = dr("k")
                        TYPE16_15_.l = dr("l")
                        TYPE16_15_.s = dr("s")
                        ''''''''''''''''''''''''''''''''''''''''''''''''
                        TYPE16_15_.count = 1

                        TYPE16_15_.A = 0
                        TYPE16_15_.N = 0
                        TYPE16_15_.Z = 0
                        TYPE16_15_.C = 0
                        TYPE16_15_.H = 0
                        TYPE16_15_.O = 0
                        TYPE16_15_.P = 0
                        TYPE16_15_.t1 = 0
                        TYPE16_15_.aa1 = 0
                        TYPE16_15_.bb1 = 0
                        ''''''''''''''''''''''''''''''''''''''''''''''''
                        If TableName(strArtNo) = "TYP16_9" Then
                            '========================================
                            TYPE16_15_.A = dr("A")
                            TYPE16_15_.N = dr("N")
                            TYPE16_15_.Z = dr("Z")
                            ' Overrides the default count of 1 and must come after both N and Z
                            ' are read. For example, Z = 300 and N = 100 give 300 / 100 + 1 = 4.
                            ' The slash is floating-point division, so the stored value depends on
                            ' the type of count.
                            TYPE16_15_.count = TYPE16_15_.Z / TYPE16_15_.N + 1
                            '========================================
                            TYPE16_15_.C = dr("C")
                            '========================================
                            TYPE16_15_.H = dr("H")
                            '========================================
                            TYPE16_15_.O = dr("O")
                            ' These last columns exist only in the TYP16_9 layout, which is why
                            ' they sit inside the table check.
                            TYPE16_15_.P = dr("P")
                            TYPE16_15_.t1 = dr("t1")
                            TYPE16_15_.aa1 = dr("aa1")
                            TYPE16_15_.bb1 = dr("bb1")
                        End If
                        Return TYPE16_15_
                    Else
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, System.Reflection.MethodInfo.GetCurrentMethod.Name, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Copies the TYPE16_25 row field by field with no derived values. Every listed column must
        ''' be present and non-null-compatible, and only the three text columns get null handling.
        ''' </summary>
        Public Function LiDB_GetType16_25(ByVal strArtNo As String) As TypeStructs.TYPE16_25
            Dim TYPE16_25_ As TypeStructs.TYPE16_25
            Dim cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        TYPE16_25_.TypNr = dr("TypNr")
                        '========================================
                        If IsDBNull(dr("CAT_METRIC")) Then
                            TYPE16_25_.CAT_METRIC = ""
                        Else
                            TYPE16_25_.CAT_METRIC = dr("CAT_METRIC")
                        End If
                        '========================================
                        If IsDBNull(dr("CAT_IMPERIAL")) Then
                            TYPE16_25_.CAT_IMPERIAL = ""
                        Else
                            TYPE16_25_.CAT_IMPERIAL = dr("CAT_IMPERIAL")
                        End If
                        '========================================
                        If IsDBNull(dr("IS_NUCLEAR")) Then
                            TYPE16_25_.IS_NUCLEAR = ""
                        Else
                            TYPE16_25_.IS_NUCLEAR = dr("IS_NUCLEAR")
                        End If
                        '========================================
                        TYPE16_25_.a = dr("a")
                        ' Field and column names match one to one here. Mixed case such as a and B
                        ' follows the column names as they stand in the table.
                        TYPE16_25_.B = dr("B")
                        TYPE16_25_.b1 = dr("b1")
                        TYPE16_25_.c = dr("c")
                        TYPE16_25_.d = dr("d")
                        TYPE16_25_.D1 = dr("D1")
                        TYPE16_25_.D2 = dr("D2")
                        TYPE16_25_.d3 = dr("d3")
                        TYPE16_25_.D4 = dr("D4")
                        TYPE16_25_.e = dr("e")
                        TYPE16_25_.F = dr("F")
                        TYPE16_25_.g = dr("g")
                        TYPE16_25_.h = dr("h")
                        TYPE16_25_.i = dr("i")
                        TYPE16_25_.j = dr("j")
                        TYPE16_25_.k = dr("k")
                        TYPE16_25_.k1 = dr("k1")
                        TYPE16_25_.l = dr("l")
                        TYPE16_25_.m = dr("m")
                        TYPE16_25_.n = dr("n")
                        TYPE16_25_.O = dr("O")
                        TYPE16_25_.P = dr("P")
                        TYPE16_25_.p1 = dr("p1")
                        TYPE16_25_.Q = dr("Q")
                        TYPE16_25_.r = dr("r")
                        TYPE16_25_.R1 = dr("R1")
                        TYPE16_25_.R2 = dr("R2")
                        TYPE16_25_.R3 = dr("R3")
                        TYPE16_25_.R4 = dr("R4")
                        TYPE16_25_.RD = dr("RD")
                        TYPE16_25_.s = dr("s")
                        TYPE16_25_.SG = dr("SG")
                        TYPE16_25_.t = dr("t")
                        TYPE16_25_.U = dr("U")
                        TYPE16_25_.v = dr("v")
                        TYPE16_25_.w = dr("w")
                        TYPE16_25_.x = dr("x")
                        TYPE16_25_.X1 = dr("X1")
                        TYPE16_25_.y = dr("y")
                        TYPE16_25_.z = dr("z")
                        Return TYPE16_25_
                    Else
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, System.Reflection.MethodInfo.GetCurrentMethod.Name, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Loads a TYPE18 record. It reads the dimension columns and computes O from k1 and k2
        ''' after both are read. GRADE defaults to 0 when the Sonderform-GRADE column is null.
        ''' </summary>
        Public Function LiDB_GetType18(ByVal strArtNo As String) As TypeStructs.TYPE18
            Dim TYPE18_ As TypeStructs.TYPE18
            Dim cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        TYPE18_.TypNr = dr("TypNr")
                        '========================================
                        If IsDBNull(dr("CAT_METRIC")) Then
                            TYPE18_.CAT_METRIC = ""
                        Else
                            TYPE18_.CAT_METRIC = dr("CAT_METRIC")
                        End If
                        '========================================
                        If IsDBNull(dr("CAT_IMPERIAL")) Then
                            TYPE18_.CAT_IMPERIAL = ""
                        Else
                            TYPE18_.CAT_IMPERIAL = dr("CAT_IMPERIAL")
                        End If
                        '========================================
                        If IsDBNull(dr("IS_NUCLEAR")) Then
                            TYPE18_.IS_NUCLEAR = ""
                        Else
                            TYPE18_.IS_NUCLEAR = dr("IS_NUCLEAR")
                        End If
                        '========================================
                        TYPE18_.E = dr("E")
                        TYPE18_.X1 = dr("X1")
                        TYPE18_.B_G = dr("B_G")
                        TYPE18_.W1 = dr("W1")
                        ' Field L is filled from the lower-case column l, so the field and column
                        ' names differ in case.
                        TYPE18_.L = dr("l")
                        TYPE18_.A = dr("A")
                        TYPE18_.k1 = dr("k1")
                        TYPE18_.k2 = dr("k2")
                        ' O is the difference between k2 and k1. For example, k1 = 20 and k2 = 55
                        ' give O = 35. This line must stay after both reads, or it would use the
                        ' record's default of 0.
                        TYPE18_.O = TYPE18_.k2 - TYPE18_.k1
                        TYPE18_.h = dr("h")
                        TYPE18_.x = dr("x")
                        TYPE18_.sm_SW = dr("sm_SW")
                        TYPE18_.d2 = dr("d2")
                        TYPE18_.smp_B2 = dr("smp_B2")
                        TYPE18_.la_B = dr("la_B")
                        TYPE18_.d3 = dr("d3")
                        TYPE18_.R = dr("R")
                        TYPE18_.s = dr("s")
                        ' The column name contains a hyphen, so it has to be looked up through the
                        ' indexer string exactly as written. A null becomes a GRADE of 0 instead
                        ' of failing the assignment.
                        If IsDBNull(dr("Sonderform-GRADE")) = True Then
                            TYPE18_.GRADE = 0
                        Else
                            TYPE18_.GRADE = dr("Sonderform-GRADE")
                        End If
                        Return TYPE18_
                    Else
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, System.Reflection.MethodInfo.GetCurrentMethod.Name, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Loads a TYPE19 record in the same way as TYPE18. It computes O from k1 and k2, applies
        ''' the same GRADE default of 0, and reads a different set of dimension columns.
        ''' </summary>
        Public Function LiDB_GetType19(ByVal strArtNo As String) As TypeStructs.TYPE19
            Dim TYPE19_ As TypeStructs.TYPE19
            Dim cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        TYPE19_.TypNr = dr("TypNr")
                        '========================================
                        If IsDBNull(dr("CAT_METRIC")) Then
                            TYPE19_.CAT_METRIC = ""
                        Else
                            TYPE19_.CAT_METRIC = dr("CAT_METRIC")
                        End If
                        '========================================
                        If IsDBNull(dr("CAT_IMPERIAL")) Then
                            TYPE19_.CAT_IMPERIAL = ""
                        Else
                            TYPE19_.CAT_IMPERIAL = dr("CAT_IMPERIAL")
                        End If
                        '========================================
                        If IsDBNull(dr("IS_NUCLEAR")) Then
                            TYPE19_.IS_NUCLEAR = ""
                        Else
                            TYPE19_.IS_NUCLEAR = dr("IS_NUCLEAR")
                        End If
                        '========================================
                        TYPE19_.E = dr("E")
                        TYPE19_.l = dr("l")
                        TYPE19_.A = dr("A")
                        TYPE19_.k1 = dr("k1")
                        TYPE19_.k2 = dr("k2")
                        ' Same derivation as in LiDB_GetType18: O equals k2 minus k1, so it must
                        ' come after both reads.
                        TYPE19_.O = TYPE19_.k2 - TYPE19_.k1
                        TYPE19_.h = dr("h")
                        TYPE19_.x = dr("x")
                        TYPE19_.B_G = dr("B_G")
                        TYPE19_.U = dr("U")
                        TYPE19_.U1 = dr("U1")
                        TYPE19_.U2 = dr("U2")
                        TYPE19_.t3 = dr("t3")
                        TYPE19_.X_KS = dr("X_KS")
                        TYPE19_.Z3 = dr("Z3")
                        TYPE19_.D1 = dr("D1")
                        ' D2 and D3 are filled from the columns D2_KS and D3_KS, not from columns
                        ' named D2 and D3. Renaming either column requires changing these two
                        ' lines.
                        TYPE19_.D2 = dr("D2_KS")
                        TYPE19_.D3 = dr("D3_KS")
                        TYPE19_.Pt = dr("Pt")
                        TYPE19_.Pt1 = dr("Pt1")
                        ' A null Sonderform-GRADE is stored as 0, as in LiDB_GetType18.
                        If IsDBNull(dr("Sonderform-GRADE")) = True Then
                            TYPE19_.GRADE = 0
                        Else
                            TYPE19_.GRADE = dr("Sonderform-GRADE")
                        End If
                        Return TYPE19_
                    Else
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, System.Reflection.MethodInfo.GetCurrentMethod.Name, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Loads a TYPE19_G record. It adds a Referenz column and has no derived fields or GRADE
        ''' handling, unlike LiDB_GetType19.
        ''' </summary>
        Public Function LiDB_GetType19_G(ByVal strArtNo As String) As TypeStructs.TYPE19_G
            Dim TYPE19_G_ As TypeStructs.TYPE19_G
            Dim cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        TYPE19_G_.TypNr = dr("TypNr")
                        '========================================
                        If IsDBNull(dr("CAT_METRIC")) Then
                            TYPE19_G_.CAT_METRIC = ""
                        Else
                            TYPE19_G_.CAT_METRIC = dr("CAT_METRIC")
                        End If
                        '========================================
                        If IsDBNull(dr("CAT_IMPERIAL")) Then
                            TYPE19_G_.CAT_IMPERIAL = ""
                        Else
                            TYPE19_G_.CAT_IMPERIAL = dr("CAT_IMPERIAL")
                        End If
                        '========================================
                        If IsDBNull(dr("IS_NUCLEAR")) Then
                            TYPE19_G_.IS_NUCLEAR = ""
                        Else
                            TYPE19_G_.IS_NUCLEAR = dr("IS_NUCLEAR")
                        End If
                        '========================================
                        TYPE19_G_.Referenz = dr("Referenz")
                        TYPE19_G_.A = dr("A")
                        TYPE19_G_.B = dr("B")
                        TYPE19_G_.t = dr("t")
                        TYPE19_G_.U = dr("U")
                        TYPE19_G_.C = dr("C")
                        TYPE19_G_.R = dr("R")
                        TYPE19_G_.s = dr("s")
                        TYPE19_G_.d1 = dr("d1")
                        TYPE19_G_.d3 = dr("d3")
                        TYPE19_G_.J = dr("J")
                        ' Several fields differ from their columns: dAS comes from AS, and GewG
                        ' below comes from Gew_gelenk. Column renames must be mirrored here.
                        TYPE19_G_.dAS = dr("AS")
                        TYPE19_G_.EF = dr("EF")
                        TYPE19_G_.GewG = dr("Gew_gelenk")
                        TYPE19_G_.V = dr("V")
                        TYPE19_G_.SG = dr("SG")
                        TYPE19_G_.SW = dr("SW")
                        ' The record holds only what was read. No value is computed after the
                        ' column copies.
                        Return TYPE19_G_
                    Else
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, System.Reflection.MethodInfo.GetCurrentMethod.Name, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

    End Class
End Module
