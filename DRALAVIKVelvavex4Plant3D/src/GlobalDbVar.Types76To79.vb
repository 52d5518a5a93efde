' Reads one catalogue row per part type from the database into the matching TypeStructs record,
' for types 761, 77, 78 and classes 11, 15, 19 and 37 of type 79. Every method builds its query
' from strSqlSelect for the article number, runs it through CreateDbCommandObject and
' CreateDbDataReader, and disposes reader and command through Using blocks. The 761 and 77 readers
' take only the first row returned. The 78 and 79 readers add a lower bound on a size column to
' the query, then scan every row and keep the smallest size that still meets the bound. Each
' method throws EPart3DdataDB, with the SQL text, when the query yields no row at all.
Option Explicit On

Partial Module GlobalDbVar


    Partial Public MustInherit Class CustomPart3DdataDB

        ''' <summary>
        ''' Datenolesen für Typ 761 (LiSOP)
        ''' </summary>
        ''' <remarks>
        ''' 
        ''' beachte: gibt's in LiSOP nur für U Profile ...
        ''' </remarks>
        Public Function LiDB_GetType761(ByVal strArtNo As String) As TypeStructs.TYPE761
            ' The command is created first and then handed to the Using block, so it is disposed
            ' when the block ends, also when the reader or a conversion below throws.
            Dim cmd As Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    ' Only the first row is read and any further rows are ignored, so with several
                    ' matches the result depends on the row order the database delivers.
                    If dr.Read Then
                        With LiDB_GetType761
                            .TypNr = CStr(dr.Item("TypNr"))
                            ' The three catalogue text columns may be NULL; DBNull becomes an
                            ' empty string here because CStr on DBNull raises
                            ' InvalidCastException.
                            If IsDBNull(dr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                            End If
                            ' The numeric columns get no NULL check: CDbl on DBNull raises
                            ' InvalidCastException, so a NULL in any of them aborts the read
                            ' before the record is complete.
                            .c = CDbl(dr.Item("c"))
                            .bmin = CDbl(dr.Item("bmin"))
                            .bmax = CDbl(dr.Item("bmax"))
                            .x = CDbl(dr.Item("x"))
                            .tmax = CDbl(dr.Item("tmax"))
                            .Lmin = CDbl(dr.Item("Lmin"))
                            .Lmax = CDbl(dr.Item("Lmax"))
                            .e = CDbl(dr.Item("e"))
                            .E_x = CDbl(dr.Item("E1"))  'hier geändert von E nach E_x()
                            .s = CDbl(dr.Item("s"))
                            .a = CDbl(dr.Item("a"))
                            .k1 = CDbl(dr.Item("k1"))
                            .k2 = CDbl(dr.Item("k2"))
                            .k3 = CDbl(dr.Item("k3"))
                            .k4 = CDbl(dr.Item("k4"))
                            .k5 = CDbl(dr.Item("k5"))
                        End With

                    Else
                        LiDB_GetType761 = Nothing
                        ' The message names the running method through reflection, then the
                        ' article number and the quoted SQL text. Reader and command are still
                        ' disposed as the exception leaves the Using blocks.
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))

                    End If
                End Using 'dr
            End Using 'cmd
        End Function

        ''' <summary>
        ''' Datenolesen für Typ 77 (LiSOP)
        ''' </summary>
        ''' <remarks>
        ''' <b>Altes Hochbahnprofil in Dralavik</b>
        ''' </remarks>
        Public Function LiDB_GetType77(ByVal strArtNo As String) As TypeStructs.TYPE77
            ' Same single-row pattern as the type 761 reader, with its own column set.
            Dim cmd As Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using cmd
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read Then
                        With LiDB_GetType77
                            .TypNr = CStr(dr.Item("TypNr"))
                            If IsDBNull(dr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                            End If
                            ' LG_intern goes through CInt, so a fractional value is rounded to an
                            ' integer with halves going to the even neighbour, e.g. 2.5 gives 2
                            ' and 3.5 gives 4.
                            .LG_intern = CInt(dr.Item("LG_intern"))
                            .e = CDbl(dr.Item("e"))
                            .B = CDbl(dr.Item("B"))
                            .c = CDbl(dr.Item("c"))
                            .r = CDbl(dr.Item("r"))
                            .R1 = CDbl(dr.Item("R1"))
                            .t = CDbl(dr.Item("t"))
                        End With

                    Else
                        LiDB_GetType77 = Nothing
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))

                    End If
                End Using 'dr
            End Using 'cmd
        End Function

        ''' <summary>
        ''' Datenolesen für Typ 78 (LiSOP)
        ''' </summary>
        ''' <param name="strArtNo">
        ''' Artikelnummer [String]
        ''' </param>
        ''' <param name="CurrentFlangeWidth">
        ''' aktuelle Flanschbreite [Double] <sup>[mm]</sup>
        ''' </param>
        ''' <returns>
        ''' Typ-Struktur 
        ''' </returns>
        ''' <remarks>
        ''' Special for: <c>LiBR3D.COMMAND_MISC_CL_Max_SLOT_EXCAVATION_DIA.Execute</c>, ...<br/>
        ''' Typenreihen-Planungsdaten, kleinstes b_Beam mit b_Beam >= Flanschbreite <br/>
        ''' Alternative zu liDB_GetType78. Keine Berücksichtigung klassen-spezifischer besonderer Anforderungen.
        ''' </remarks>
        Public Function LiDB_GetType78(ByVal strArtNo As String, ByVal CurrentFlangeWidth As Double) As TypeStructs.TYPE78

            ' The width is written with the invariant culture so the SQL always gets a decimal
            ' point: 12.5 becomes "12.5", not "12,5" as a German culture would give. The bound is
            ' applied to the expression b_Beam*1 rather than to the bare column.
            Dim StrSqlFilter As String = strSqlSelect(strArtNo) & " and ((b_Beam*1) >= " & CurrentFlangeWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
            ' The record starts new with B = 99999 as the upper sentinel. B holds the best width
            ' found so far and is also the bar that the next row must beat.
            LiDB_GetType78 = New TypeStructs.TYPE78
            LiDB_GetType78.B = 99999

            Using cmd As Common.DbCommand = CreateDbCommandObject(StrSqlFilter)
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    Dim gotData As Boolean = False
                    ' Every returned row is scanned; the loop, not the query, picks the smallest
                    ' fitting b_Beam.
                    While dr.Read()
                        ' gotData only records that some row came back, even one that the test
                        ' below rejects.
                        gotData = True
                        ' A row replaces the current pick only when its b_Beam is strictly smaller
                        ' than B and at least the flange width, which repeats the SQL bound on the
                        ' client side. Example: width 100 with rows 120, 110, 140 takes 120, then
                        ' 110, then skips 140, and returns the 110 row. With equal b_Beam values
                        ' the first row read stays. Because And is used, both comparisons are
                        ' evaluated for every row.
                        If LiDB_GetType78.B > dr.Item("b_Beam") _
                            And dr.Item("b_Beam") >= CurrentFlangeWidth Then
                            With LiDB_GetType78
                                ' B takes b_Beam, so later rows are measured against this pick.
                                ' The table's own B column goes to B_x further down.
                                .B = CDbl(dr.Item("b_Beam"))
                                .TypNr = CStr(dr.Item("TypNr"))
                                If IsDBNull(dr.Item("CAT_METRIC")) Then
                                    .CAT_METRIC = ""
                                Else
                                    .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                                End If
                                If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                    .CAT_IMPERIAL = ""
                                Else
                                    .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                                End If
                                If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                    .IS_NUCLEAR = ""
                                Else
                                    .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                                End If
                                .e = CDbl(dr.Item("e"))
                                .v = CDbl(dr.Item("v"))
                                .m = CDbl(dr.Item("m"))
                                .c = CDbl(dr.Item("c"))
                                .Ri = CDbl(dr.Item("Ri"))
                                .d = CDbl(dr.Item("d"))
                                .h = CDbl(dr.Item("h"))
                                .s = CDbl(dr.Item("s"))
                                .O = CDbl(dr.Item("O"))
                                .U = CDbl(dr.Item("U"))
                                .j = CDbl(dr.Item("j"))
                                .g = CDbl(dr.Item("g"))
                                .F = CDbl(dr.Item("F"))
                                .w = CDbl(dr.Item("w"))
                                .x = CDbl(dr.Item("x"))
                                .B_x = CDbl(dr.Item("B"))
                            End With
                        End If
                    End While 'dr.Read

                    ' The exception comes only when no row was returned. If rows came back but
                    ' none passed the test, for instance all with b_Beam of 99999 or more, the
                    ' record is returned with B = 99999 and the other fields unset.
                    If gotData = False Then
                        LiDB_GetType78 = Nothing
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))
                    End If
                End Using 'dr
            End Using 'cmd
        End Function

        ''' <summary>
        ''' Datenolesen für Typ 79 Klasse 11 (LiSOP)
        ''' </summary>
        Public Function LiDB_GetType79_11(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_11
            ' Same smallest-fitting scan as the type 78 reader, keyed on Lmax instead of b_Beam.
            ' Example: CurrentLdim 2500 with rows 3000, 2500, 4000 returns the 2500 row, because
            ' equality passes both the SQL and the client bound.
            Dim StrSqlFilter As String = strSqlSelect(strArtNo) & " and ((Lmax*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
            LiDB_GetType79_11 = New TypeStructs.TYPE79_11
            ' The sentinel is 999999; a row whose Lmax is at or above it is never taken, and if
            ' only such rows come back, the record keeps this Lmax with no exception.
            LiDB_GetType79_11.Lmax = 999999
            Using cmd As Common.DbCommand = CreateDbCommandObject(StrSqlFilter)
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    Dim gotData As Boolean = False
                    While dr.Read()
                        gotData = True
                        ' Strictly smaller Lmax replaces the pick, so among rows with the same
                        ' Lmax the first one read wins.
                        If LiDB_GetType79_11.Lmax > dr.Item("Lmax") _
                            And dr.Item("Lmax") >= CurrentLdim Then
                            With LiDB_GetType79_11
                                ' Lmax is stored first, so it becomes the bar for the remaining
                                ' rows.
                                .Lmax = CDbl(dr.Item("Lmax"))
                                .TypNr = CStr(dr.Item("TypNr"))
                                If IsDBNull(dr.Item("CAT_METRIC")) Then
                                    .CAT_METRIC = ""
                                Else
                                    .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                                End If
                                If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                    .CAT_IMPERIAL = ""
                                Else
                                    .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                                End If
                                If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                    .IS_NUCLEAR = ""
                                Else
                                    .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                                End If
                                .x = CDbl(dr.Item("x"))
                                .a = CDbl(dr.Item("a"))
                                .h = CDbl(dr.Item("h"))
                                .H1 = CDbl(dr.Item("H1"))
                                .U = CDbl(dr.Item("U"))
                                .e = CDbl(dr.Item("e"))
                            End With
                        End If
                    End While 'dr.read

                    ' Raised only when the reader returned no row at all; rows rejected by the
                    ' test above do not lead here.
                    If gotData = False Then
                        LiDB_GetType79_11 = Nothing
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))
                    End If
                End Using 'dr
            End Using 'cmd
        End Function

        ''' <summary>
        ''' Datenolesen für Typ 79 Klasse 15 (LiSOP)
        ''' </summary>
        Public Function LiDB_GetType79_15(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_15
            ' Same Lmax filter and invariant-culture formatting as the class 11 reader.
            Dim StrSqlFilter As String = strSqlSelect(strArtNo) & " and ((Lmax*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

            LiDB_GetType79_15 = New TypeStructs.TYPE79_15
            ' The sentinel here is 9999999, ten times the one in the class 11, 19 and 37 readers,
            ' so rows with larger Lmax values can still be taken.
            LiDB_GetType79_15.Lmax = 9999999
            Using cmd As Common.DbCommand = CreateDbCommandObject(StrSqlFilter)
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    Dim gotData As Boolean = False
                    While dr.Read()
                        gotData = True
                        ' Same strict-smaller test as the other readers: ties keep the first row
                        ' read, and CurrentLdim is checked again on the client.
                        If LiDB_GetType79_15.Lmax > dr.Item("Lmax") _
                            And dr.Item("Lmax") >= CurrentLdim Then
                            With LiDB_GetType79_15
                                .Lmax = CDbl(dr.Item("Lmax"))
                                .TypNr = CStr(dr.Item("TypNr"))
                                If IsDBNull(dr.Item("CAT_METRIC")) Then
                                    .CAT_METRIC = ""
                                Else
                                    .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                                End If
                                If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                    .CAT_IMPERIAL = ""
                                Else
                                    .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                                End If
                                If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                    .IS_NUCLEAR = ""
                                Else
                                    .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                                End If
                                .e = CDbl(dr.Item("e"))
                                .B = CDbl(dr.Item("B"))
                                ' Pt is the one column in this record read as text through CStr.
                                ' Like the numeric columns, it has no NULL check.
                                .Pt = CStr(dr.Item("Pt"))
                                .PH = CDbl(dr.Item("PH"))
                                .PB = CDbl(dr.Item("PB"))
                                .PD = CDbl(dr.Item("PD"))
                                .T3PH = CDbl(dr.Item("T3PH"))
                                .T3PB = CDbl(dr.Item("T3PB"))
                                .T3PD = CDbl(dr.Item("T3PD"))
                            End With
                        End If
                    End While 'dr.read

                    ' As in the other scanning readers, an empty result throws, while a result
                    ' with no accepted row returns the record with the sentinel Lmax.
                    If gotData = False Then
                        LiDB_GetType79_15 = Nothing
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))
                    End If
                End Using 'dr
            End Using 'cmd
        End Function

        ''' <summary>
        ''' Datenolesen für Typ 79 Klasse 19 (LiSOP)
        ''' </summary>
        Public Function LiDB_GetType79_19(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_19
            ' This filter compares Lmax directly, without the *1 used in the other readers; the
            ' client check below applies the same bound again.
            Dim StrSqlFilter As String = strSqlSelect(strArtNo) & " and ( Lmax >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
            LiDB_GetType79_19 = New TypeStructs.TYPE79_19
            ' Same 999999 sentinel as the class 11 and 37 readers.
            LiDB_GetType79_19.Lmax = 999999
            Using cmd As Common.DbCommand = CreateDbCommandObject(StrSqlFilter)
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    Dim gotData As Boolean = False
                    While dr.Read()
                        gotData = True
                        ' Picks the smallest Lmax not below CurrentLdim; a row equal to the
                        ' current pick does not replace it.
                        If LiDB_GetType79_19.Lmax > dr.Item("Lmax") _
                            And dr.Item("Lmax") >= CurrentLdim Then
                            With LiDB_GetType79_19
                                .Lmax = CDbl(dr.Item("Lmax"))
                                .TypNr = CStr(dr.Item("TypNr"))
                                If IsDBNull(dr.Item("CAT_METRIC")) Then
                                    .CAT_METRIC = ""
                                Else
                                    .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                                End If
                                If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                    .CAT_IMPERIAL = ""
                                Else
                                    .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                                End If
                                If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                    .IS_NUCLEAR = ""
                                Else
                                    .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                                End If
                                ' Apart from the key and the catalogue text fields, e is the only
                                ' column this class reads.
                                .e = CDbl(dr.Item("e"))
                            End With
                        End If
                    End While 'dr.read

                    ' Thrown only when the query returned nothing; if rows came but none were
                    ' taken, the result keeps Lmax = 999999.
                    If gotData = False Then
                        LiDB_GetType79_19 = Nothing
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))
                    End If
                End Using 'dr
            End Using 'cmd
        End Function


        ''' <summary>
        ''' Datenolesen für Typ 79 Klasse 37 (LiSOP)
        ''' </summary>
        Public Function LiDB_GetType79_37(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_37
            ' Same Lmax filter as the class 11 and 15 readers, with the bound formatted in the
            ' invariant culture.
            Dim StrSqlFilter As String = strSqlSelect(strArtNo) & " and ((Lmax*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
            LiDB_GetType79_37 = New TypeStructs.TYPE79_37
            ' The sentinel is 999999; rows with Lmax at or above it are never selected.
            LiDB_GetType79_37.Lmax = 999999
            Using cmd As Common.DbCommand = CreateDbCommandObject(StrSqlFilter)
                Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                    Dim gotData As Boolean = False
                    While dr.Read()
                        gotData = True
                        ' Example: CurrentLdim 800 with rows 1200, 900, 900 keeps 1200, then the
                        ' first 900, and ignores the second 900 because the test is strictly
                        ' smaller.
                        If LiDB_GetType79_37.Lmax > dr.Item("Lmax") _
                            And dr.Item("Lmax") >= CurrentLdim Then
                            With LiDB_GetType79_37
                                ' Lmax is set before the other fields so the next row is compared
                                ' against this pick.
                                .Lmax = CDbl(dr.Item("Lmax"))
                                .TypNr = CStr(dr.Item("TypNr"))
                                If IsDBNull(dr.Item("CAT_METRIC")) Then
                                    .CAT_METRIC = ""
                                Else
                                    .CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                                End If
                                If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                                    .CAT_IMPERIAL = ""
                                Else
                                    .CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                                End If
                                If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                                    .IS_NUCLEAR = ""
                                Else
                                    .IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                                End If
                                .e = CDbl(dr.Item("e"))
                                .a = CDbl(dr.Item("a"))
                                .B = CDbl(dr.Item("B"))
                                .s = CDbl(dr.Item("s"))
                            End With
                        End If
                    End While 'dr.read

                    ' An EPart3DdataDB exception with the SQL text is raised only when no row came
                    ' back at all.
                    If gotData = False Then
                        LiDB_GetType79_37 = Nothing
                        Throw New EPart3DdataDB("Function " & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : " & Chr(34) & cmd.CommandText & Chr(34))
                    End If
                End Using 'dr
            End Using 'cmd
        End Function
    End Class

End Module
