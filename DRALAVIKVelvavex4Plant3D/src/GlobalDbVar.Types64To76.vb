' Looks up one catalogue row per article number and copies it into the record for one part type:
' 64, 65, 70 to 75 or 760. Every method takes the same path. It builds a command from
' strSqlSelect(strArtNo) and opens a reader on it. From the first row it copies TypNr and three
' text columns, with DBNull turned into an empty string, then the dimension columns of that part
' type. No state is kept between calls, and the command and reader are disposed on every exit. The
' methods pass only the article number to strSqlSelect, so which table answers is decided outside
' them and must have the columns the called method reads.
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports System.Reflection


Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB


        ''' <summary>
        ''' Returns the TYPE64 record for strArtNo from the first row the query yields, with TypNr,
        ''' the three text columns and the dimensions a and B; when no row comes back it throws
        ''' EPart3DdataDB instead of returning an empty record.
        ''' </summary>
        Public Function LiDB_GetType64(ByVal strArtNo As String) As TypeStructs.TYPE64


            ' The reader is nested inside the command's Using, so on every exit, including the
            ' throw below and any conversion error, the reader is disposed first and then the
            ' command.
            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    ' Read moves to the first row and is False when the query yields none; only
                    ' that first row is copied, so if several rows match the article number the
                    ' rest are ignored.
                    If dbDataReader.Read Then

                        ' With on the function name fills the return value in place, field by
                        ' field, and whatever the block has set is what the caller receives at End
                        ' Function.
                        With LiDB_GetType64
                            ' TypNr gets no DBNull check: CStr on DBNull throws
                            ' InvalidCastException, so a row with a null TypNr aborts the whole
                            ' read.
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                ' A NULL text column becomes an empty string, so callers get the
                                ' same value for NULL and for a stored empty text and cannot tell
                                ' them apart.
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If
                            ' Daten zum Part64:
                            .a = CDbl(dbDataReader("a"))
                            ' Dimensions are converted with CDbl without a DBNull check: a null a
                            ' or B throws InvalidCastException, a numeric value is widened to
                            ' Double, and a text value is parsed as a number.
                            .B = CDbl(dbDataReader("B"))
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType64 = Nothing
                        ' GetCurrentMethod.Name yields LiDB_GetType64 here, so the shared message
                        ' text still names the method that failed.
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        ' For strArtNo 4711 the message reads Function LiDB_GetType64: Part 4711
                        ' not found in data table ! then a line break, then SQL : with the command
                        ' text in double quotes, showing the exact query that found nothing.
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function



        ''' <summary>
        ''' Same lookup as LiDB_GetType64, but fills a TYPE65 with the dimensions l and D2; no row
        ''' for strArtNo throws EPart3DdataDB.
        ''' </summary>
        Public Function LiDB_GetType65(ByVal strArtNo As String) As TypeStructs.TYPE65


            ' The query receives only the article number, so the table it reads is fixed by
            ' strSqlSelect and CreateDbCommandObject; if that table lacks an l or D2 column, the
            ' name lookups below fail.
            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType65
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If
                            ' Daten zum Part65:
                            .l = CDbl(dbDataReader("l"))
                            ' D2 is read after l; if either is NULL the InvalidCastException
                            ' leaves the function and the caller gets no partial TYPE65.
                            .D2 = CDbl(dbDataReader("D2"))
                        End With
                    Else
                        ' Exception :
                        LiDB_GetType65 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function


        ''' <summary>
        ''' Fills a TYPE70 from the first matching row; unlike the other methods here it reads its
        ''' dimensions through the Value helper and converts them with CType, Variante and Gln to
        ''' Integer and the rest to Double.
        ''' </summary>
        Public Function LiDB_GetType70(ByVal strArtNo As String) As TypeStructs.TYPE70


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType70
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If
                            ' Daten zum Part70:
                            .Variante = CType(Value(dbDataReader, "Variante"), Integer)
                            ' Any handling of NULL or missing columns here comes from Value, not
                            ' from this method; CType then throws if the result cannot be
                            ' converted to Double.
                            .D = CType(Value(dbDataReader, "D"), Double)
                            .DA = CType(Value(dbDataReader, "DA"), Double)
                            .A = CType(Value(dbDataReader, "A"), Double)
                            .B = CType(Value(dbDataReader, "B"), Double)
                            .C = CType(Value(dbDataReader, "C"), Double)
                            .H = CType(Value(dbDataReader, "H"), Double)
                            ' Gln is converted to Integer like Variante, while the neighbouring
                            ' Gla and Glb stay Double.
                            .Gln = CType(Value(dbDataReader, "Gln"), Integer)
                            .Gla = CType(Value(dbDataReader, "Gla"), Double)
                            .Glb = CType(Value(dbDataReader, "Glb"), Double)
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType70 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        ' No row raises EPart3DdataDB with LiDB_GetType70 in the message, in the
                        ' same text layout as the other methods.
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function


        ''' <summary>
        ''' Fills a TYPE71 with ten numeric columns, e through ANZ, each read straight from the
        ''' reader with CDbl.
        ''' </summary>
        Public Function LiDB_GetType71(ByVal strArtNo As String) As TypeStructs.TYPE71


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType71
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If

                            ' Daten zum Part71:
                            .e = CDbl(dbDataReader("e"))
                            .a = CDbl(dbDataReader("a"))
                            .a1 = CDbl(dbDataReader("a1"))
                            .b1 = CDbl(dbDataReader("b1"))
                            .F = CDbl(dbDataReader("F"))
                            .t = CDbl(dbDataReader("t"))
                            .U = CDbl(dbDataReader("U"))
                            .L1 = CDbl(dbDataReader("L1"))
                            .n = CDbl(dbDataReader("n"))
                            .ANZ = CDbl(dbDataReader("ANZ"))
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType71 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function



        ''' <summary>
        ''' Fills a TYPE72 from the columns a and B, the same two dimension columns LiDB_GetType64
        ''' reads, but into the TYPE72 record.
        ''' </summary>
        Public Function LiDB_GetType72(ByVal strArtNo As String) As TypeStructs.TYPE72


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    ' An empty result is the only case that reaches the EPart3DdataDB branch;
                    ' exceptions from the conversions in the With block propagate unchanged, since
                    ' there is no Catch here.
                    If dbDataReader.Read Then

                        With LiDB_GetType72
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If
                            ' Daten zum Part72:
                            .a = CDbl(dbDataReader("a"))
                            .B = CDbl(dbDataReader("B"))
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType72 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function

        ''' <summary>
        ''' Fills a TYPE73 with the eight dimensions a, e, k, D1, g, h, F and c.
        ''' </summary>
        Public Function LiDB_GetType73(ByVal strArtNo As String) As TypeStructs.TYPE73


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType73
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If
                            ' Daten zum Part73:
                            .a = CDbl(dbDataReader("a"))
                            .e = CDbl(dbDataReader("e"))
                            .k = CDbl(dbDataReader("k"))
                            .D1 = CDbl(dbDataReader("D1"))
                            .g = CDbl(dbDataReader("g"))
                            .h = CDbl(dbDataReader("h"))
                            .F = CDbl(dbDataReader("F"))
                            .c = CDbl(dbDataReader("c"))

                        End With

                    Else
                        ' Exception :
                        LiDB_GetType73 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function

        ''' <summary>
        ''' Fills a TYPE74 from the dimensions a and e of the first matching row; a missing row
        ''' throws EPart3DdataDB naming LiDB_GetType74.
        ''' </summary>
        Public Function LiDB_GetType74(ByVal strArtNo As String) As TypeStructs.TYPE74


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType74
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If
                            ' Daten zum Part74:
                            .a = CDbl(dbDataReader("a"))
                            ' e is read by name like a, so the query's result must contain a
                            ' column called e or the lookup fails before any record is returned.
                            .e = CDbl(dbDataReader("e"))
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType74 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function

        ''' <summary>
        ''' Fills a TYPE75 with the dimensions a, e, c and s from the first row found for strArtNo.
        ''' </summary>
        Public Function LiDB_GetType75(ByVal strArtNo As String) As TypeStructs.TYPE75


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType75
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If

                            ' Daten zum Part75:
                            .a = CDbl(dbDataReader("a"))
                            .e = CDbl(dbDataReader("e"))
                            .c = CDbl(dbDataReader("c"))
                            .s = CDbl(dbDataReader("s"))
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType75 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function

        ''' <summary>
        ''' Fills a TYPE760 with eleven dimensions: c, bmin, tmax, s, a1, a2 and k1 to k5.
        ''' </summary>
        Public Function LiDB_GetType760(ByVal strArtNo As String) As TypeStructs.TYPE760


            Using DBcmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dbDataReader As DbDataReader = CreateDbDataReader(DBcmd)

                    If dbDataReader.Read Then

                        With LiDB_GetType760
                            .TypNr = CStr(dbDataReader("TypNr"))
                            ' Catalog info (commercial data)
                            If IsDBNull(dbDataReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
                            End If

                            If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
                            End If
                            ' IS_NUCLEAR
                            If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
                            End If

                            ' Daten zum Part760:
                            .c = CDbl(dbDataReader("c"))
                            .bmin = CDbl(dbDataReader("bmin"))
                            .tmax = CDbl(dbDataReader("tmax"))
                            .s = CDbl(dbDataReader("s"))
                            .a1 = CDbl(dbDataReader("a1"))
                            .a2 = CDbl(dbDataReader("a2"))
                            .k1 = CDbl(dbDataReader("k1"))
                            .k2 = CDbl(dbDataReader("k2"))
                            .k3 = CDbl(dbDataReader("k3"))
                            .k4 = CDbl(dbDataReader("k4"))
                            .k5 = CDbl(dbDataReader("k5"))
                        End With

                    Else
                        ' Exception :
                        LiDB_GetType760 = Nothing
                        Dim strProcName As String = MethodBase.GetCurrentMethod.Name
                        ' The message names LiDB_GetType760, so a caller catching EPart3DdataDB
                        ' can tell from the text which part type and which SQL found no row.
                        Throw New EPart3DdataDB("Function " & strProcName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & DBcmd.CommandText & """")

                    End If
                End Using
            End Using

        End Function

    End Class

End Module
