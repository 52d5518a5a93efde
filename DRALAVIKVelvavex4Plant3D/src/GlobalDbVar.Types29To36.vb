' Reads the stored dimensions of several part types in the 29 to 36 range from the part database
' into TypeStructs records, with one reader function per type. Each reader builds its SELECT from
' the article number through strSqlSelect, opens a command and a reader with CreateDbCommandObject
' and CreateDbDataReader, and copies columns of the current row into the fields of the structure
' it returns. The catalog columns CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR are read the same way in
' every reader, with database null turned into an empty string. Most readers use only the first
' row, while LiDB_GetType34 scans every row to pick the shortest length at or above a requested
' one. When no row comes back, each reader throws EPart3DdataDB carrying the function name, the
' article number and the SQL text.
Imports System.Data.Common
Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB
        ' **
        ' ** READ SINGLE DATA RECORDS
        ' **

        ' ** READ TYPE 29 RECORDS
        Public Function LiDB_GetType29(ByVal strArtNo As String) As TypeStructs.TYPE29

            ' The With block writes straight into the function's return value, so every field set
            ' below is what the caller receives; nothing is copied at the end.
            With LiDB_GetType29
                ' The command and the reader sit in nested Using blocks, so both are disposed when
                ' the function returns normally and also when the not-found exception below leaves
                ' the block.
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        ' Only the first row is used; any further rows that match the article
                        ' number are ignored.
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            ' A null catalog column becomes an empty string, so callers can test
                            ' the text without checking for DBNull; the same rule is applied to
                            ' CAT_IMPERIAL and IS_NUCLEAR.
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' The numeric dimensions of this type go through the Value helper,
                            ' whereas most other readers here assign rdr.Item directly.
                            .A = Value(rdr, "A")
                            .B = Value(rdr, "B")
                            .D = Value(rdr, "D")
                            .d1 = Value(rdr, "d1")
                            ' d2 and E start at zero; E is overwritten in both branches below, but
                            ' d2 keeps zero unless the article number selects the branch that
                            ' reads it.
                            .d2 = 0
                            .s = Value(rdr, "s")
                            .t = Value(rdr, "t")
                            .E = 0
                            .F = Value(rdr, "F")
                            .LA = Value(rdr, "LA")
                            ' Mid is 1-based, so this tests the fifth character of the article
                            ' number; an article number shorter than five characters gives an
                            ' empty string and falls into the Else branch.
                            If Mid(strArtNo, 5, 1) = "2" Or Mid(strArtNo, 5, 1) = "6" Then
                                '2.+6. position isset 
                                .d2 = Value(rdr, "d2")
                                ' For these variants E is taken from the Emax column instead of E,
                                ' and LA is left as stored.
                                .E = Value(rdr, "Emax")
                            Else
                                ' The other variants read E directly and have their length
                                ' shortened by s in the next step.
                                .E = Value(rdr, "E")
                                ' LA is reduced by s, for example LA 120 and s 5 give 115; this
                                ' only happens when the fifth character is neither 2 nor 6.
                                .LA = .LA - .s
                            End If

                            ' A stored d1 of zero means d1 takes the value of D, for example D 60
                            ' and d1 0 give d1 60; this runs after both branches, so it applies to
                            ' every variant.
                            If 0 = .d1 Then .d1 = .D
                        Else
                            ' Clearing the return value has no effect the caller can see, because
                            ' the Throw that follows means the function never returns normally.
                            LiDB_GetType29 = Nothing
                            ' The message format receives the method name, the article number, a
                            ' line break and the full command text, so the failing query can be
                            ' read from the exception.
                            Throw New EPart3DdataDB( _
                                String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

        ' ** READ TYPE 29_9 RECORDS
        Public Function LiDB_GetType29_9(ByVal strArtNo As String) As TypeStructs.TYPE29_9

            ' Reads the same three catalog columns as the other readers plus four dimensions,
            ' taken from the first matching row.
            With LiDB_GetType29_9
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' These dimensions are assigned from rdr.Item without the DBNull test
                            ' used for the catalog columns, so each of these columns has to hold a
                            ' value for the assignment to succeed.
                            .B = rdr.Item("B")
                            .s = rdr.Item("s")
                            .e = rdr.Item("e")
                            .a = rdr.Item("a")
                        Else
                            ' As in the other readers, the return value is cleared only before
                            ' throwing the not-found error.
                            LiDB_GetType29_9 = Nothing
                            Throw New EPart3DdataDB( _
                                String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

        ' ** READ TYPE 30 RECORDS
        Public Function LiDB_GetType30(ByVal strArtNo As String) As TypeStructs.TYPE30
            ' This reader looks up its message format by key in the project's resources, while
            ' the others use typed My.Resources properties. If the key is missing,
            ' GetString returns Nothing and String.Format throws ArgumentNullException instead of
            ' the intended error.
            Dim resources As System.Resources.ResourceManager = My.Resources.ResourceManager

            With LiDB_GetType30
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))

                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)

                        ' Only the first matching row fills the record, in the same way as
                        ' LiDB_GetType29.
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' The seven dimension columns are copied as stored, with no derived
                            ' values and no null handling.
                            .d = rdr.Item("d")
                            .c = rdr.Item("c")
                            .B = rdr.Item("B")
                            .r = rdr.Item("r")
                            .F = rdr.Item("F")
                            .a = rdr.Item("a")
                            .SG = rdr.Item("SG")
                        Else
                            LiDB_GetType30 = Nothing
                            ' Unlike the other readers, this message format is looked up by its
                            ' resource key string at run time instead of through the typed
                            ' resource property.
                            Throw New EPart3DdataDB( _
                                String.Format(resources.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX3"), _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

        ' ** READ TYPE 32 RECORDS
        Public Function LiDB_GetType32(ByVal strArtNo As String) As TypeStructs.TYPE32

            ' Reads a single record of type 32 with the same command, reader and not-found
            ' handling as the readers above.
            With LiDB_GetType32
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' All nine dimension columns, SG included, are read directly and must
                            ' be non-null in the row.
                            .e = rdr.Item("e")
                            .H1 = rdr.Item("H1")
                            .D1 = rdr.Item("D1")
                            .d3 = rdr.Item("d3")
                            .r = rdr.Item("r")
                            .k = rdr.Item("k")
                            .R1 = rdr.Item("R1")
                            .k1 = rdr.Item("k1")
                            .SG = rdr.Item("SG")
                        Else
                            LiDB_GetType32 = Nothing
                            Throw New EPart3DdataDB( _
                                String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

        ' ** READ TYPE 33 RECORDS
        Public Function LiDB_GetType33(ByVal strArtNo As String) As TypeStructs.TYPE33

            ' Reads a single record of type 33 in the same way; only the list of dimension columns
            ' differs.
            With LiDB_GetType33
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' Five dimension columns are copied unchanged into the record.
                            .d = rdr.Item("d")
                            .r = rdr.Item("r")
                            .F = rdr.Item("F")
                            .c = rdr.Item("c")
                            .SG = rdr.Item("SG")
                        Else
                            LiDB_GetType33 = Nothing
                            Throw New EPart3DdataDB( _
                                String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

        ' **
        ' ** READ MULTIPLE DATA RECORDS
        ' **

        ' ** READ 1st RECORD WITH LENGTH >= LGiven FOR TYPE 34
        Public Function LiDB_GetType34(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE34

            With LiDB_GetType34
                ' L starts at 99999 so that the first qualifying row is always smaller and gets
                ' taken; a table whose lengths are all 99999 or more leaves L at 99999 and the
                ' other fields unset, even though rows were found.
                .L = 99999  ' init for min search

                ' The length limit is added to the base SELECT, and InvariantCulture keeps a
                ' decimal point in the SQL text whatever the current culture is, so 12.5 is
                ' written as 12.5 and not 12,5.
                Dim strSql As String = strSqlSelect(strArtNo) & _
                                       " and ( (L*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSql)
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        ' found records whether the query returned any row at all; it does not
                        ' record whether a row was taken into the record.
                        Dim found As Boolean = False
                        ' Every row is read, so the result does not depend on the order in which
                        ' the database returns the rows.
                        While rdr.Read
                            found = True
                            ' A row replaces the current choice only when its L is strictly
                            ' smaller and still at least CurrentLdim. With CurrentLdim 250 and
                            ' rows of L 300, 260 and 400, 300 is taken first, 260 replaces it and
                            ' 400 is skipped, which gives 260. Of several rows with the same L,
                            ' the first one read is kept.
                            If .L > rdr.Item("L") And _
                               rdr.Item("L") >= CurrentLdim Then
                                .L = rdr.Item("L")
                                ' The whole record, catalog columns and dimensions alike, is
                                ' refilled from the chosen row, so every field always comes from
                                ' one row.
                                .TypNr = rdr.Item("TypNr")
                                If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                    .CAT_METRIC = ""
                                Else
                                    .CAT_METRIC = rdr.Item("CAT_METRIC")
                                End If
                                If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                    .CAT_IMPERIAL = ""
                                Else
                                    .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                                End If
                                If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                    .IS_NUCLEAR = ""
                                Else
                                    .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                                End If
                                ' Dimensions of this type go through the Value helper, in the same
                                ' way as for type 29.
                                .A = Value(rdr, "A")
                                .C = Value(rdr, "C")
                                .B = Value(rdr, "B")
                                .D = Value(rdr, "D")
                                .d1 = Value(rdr, "d1")
                                .d2 = Value(rdr, "d2")
                                .d4 = Value(rdr, "d4")
                                .Er = Value(rdr, "Er")
                                .F = Value(rdr, "F")
                                .s = Value(rdr, "s")
                                .t1 = Value(rdr, "t1")
                                .H = Value(rdr, "H")
                                .K = Value(rdr, "K")
                                .N1 = Value(rdr, "N1")
                            End If
                        End While
                        ' The error is raised only when the filtered query returned no rows, that
                        ' is, when no stored length reaches CurrentLdim for this article number.
                        If Not found Then
                            LiDB_GetType34 = Nothing
                            ' This reader builds its message inline and does not use the shared
                            ' resource format, though it carries the same details: method name,
                            ' article number and quoted SQL text.
                            Throw New EPart3DdataDB( _
                                "Function " & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                                ": Part " & strArtNo & _
                                " not found in data table ! " & vbNewLine & "SQL : """ & _
                                ldcm.CommandText & """")
                        End If

                    End Using
                End Using
            End With
        End Function

        ' ** READ TYPE 35 RECORDS
        Public Function LiDB_GetType35(ByVal strArtNo As String) As TypeStructs.TYPE35

            ' Reads a single record of type 35 from the first row matching the article number.
            With LiDB_GetType35
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' The seven dimension columns are read directly from the reader
                            ' without any null test.
                            .l = rdr.Item("l")
                            .B = rdr.Item("B")
                            .i = rdr.Item("i")
                            .PL = rdr.Item("PL")
                            .Q = rdr.Item("Q")
                            .F = rdr.Item("F")
                            .e = rdr.Item("e")
                        Else
                            LiDB_GetType35 = Nothing
                            Throw New EPart3DdataDB( _
                                String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

        ' ** READ TYPE 36 RECORDS
        Public Function LiDB_GetType36(ByVal strArtNo As String) As TypeStructs.TYPE36

            ' Reads a single record of type 36, the widest single-row record in this group, from
            ' the first matching row.
            With LiDB_GetType36
                Using ldcm As DbCommand = _
                    CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using rdr As DbDataReader = _
                        CreateDbDataReader(ldcm)
                        If rdr.Read Then
                            .TypNr = rdr.Item("TypNr")
                            If IsDBNull(rdr.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = rdr.Item("CAT_METRIC")
                            End If
                            If IsDBNull(rdr.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = rdr.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(rdr.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = rdr.Item("IS_NUCLEAR")
                            End If
                            ' All fifteen dimension columns are copied as stored; column names are
                            ' matched by the reader, so the lowercase d and the uppercase D1 refer
                            ' to different columns here.
                            .DA = rdr.Item("DA")
                            .a = rdr.Item("a")
                            .d = rdr.Item("d")
                            .D1 = rdr.Item("D1")
                            .e = rdr.Item("e")
                            .s = rdr.Item("s")
                            .B5 = rdr.Item("B5")
                            .B7 = rdr.Item("B7")
                            .H8 = rdr.Item("H8")
                            .L12 = rdr.Item("L12")
                            .g = rdr.Item("g")
                            .h = rdr.Item("h")
                            .HS = rdr.Item("HS")
                            .HR = rdr.Item("HR")
                            .b3 = rdr.Item("b3")
                        Else
                            ' As in every reader, a missing article number ends in EPart3DdataDB
                            ' and not in an empty record.
                            LiDB_GetType36 = Nothing
                            Throw New EPart3DdataDB( _
                                String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                              strArtNo, vbNewLine, ldcm.CommandText))
                        End If
                    End Using
                End Using
            End With

        End Function

    End Class

End Module
