' Loads the dimension records of part types 49 to 55 from the database, one function per type,
' each returning a filled TypeStructs record. Every function follows the same path: the class's
' strSqlSelect turns a key into SQL, CreateDbCommandObject wraps it in a command, and
' CreateDbDataReader runs it. Only the first row is read. The three catalog columns CAT_METRIC,
' CAT_IMPERIAL and IS_NUCLEAR get NULL replaced by an empty string, while every other column is
' copied as it is. A missing row raises EPart3DdataDB instead of returning an empty record, so
' callers can treat any returned value as a real database hit.
Imports System.Data.Common

Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB

#Region "Types - DB part access functions"

        ''' <summary>
        ''' Returns the TYPE49_2 row for an article number. Unlike the other functions here, it
        ''' looks the part up by the type number taken from the front of the article number rather
        ''' than by the whole article number.
        ''' </summary>
        Public Function LiDB_GetType49_2(ByVal strArtNo As String) As TypeStructs.TYPE49_2
            ' The lookup key is the first six characters, so "ABCDEFGH" queries "ABCDEF". An
            ' article number shorter than six characters makes Substring throw
            ' ArgumentOutOfRangeException before any SQL is built.
            Dim strTypNr As String = strArtNo.Substring(0, 6)

            ' The command is declared outside the Using block so that its CommandText can still be
            ' read for the error message in the Else branch. Using (DBCommand) still disposes it
            ' on every exit path, including the Throw.
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strTypNr))
            Using (DBCommand)
                ' The reader is nested inside the command's Using, so it is disposed first, before
                ' the command that produced it, whether the function returns or throws.
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    ' Read is called once. A query that matches several rows yields only the
                    ' first, in whatever order the database returns them, and the rest are
                    ' ignored.
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type49_2 As New TypeStructs.TYPE49_2
                        ' TypNr and all dimension columns are read by column name, so a column
                        ' missing from the SELECT makes the indexer fail. These columns also get
                        ' no DBNull handling, unlike the three catalog columns.
                        Type49_2.TypNr = DBDataReader("TypNr")

                        ' For CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR, a database NULL becomes "",
                        ' so callers see an empty string rather than DBNull for these three
                        ' fields.
                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type49_2.CAT_METRIC = "" Else Type49_2.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type49_2.CAT_IMPERIAL = "" Else Type49_2.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type49_2.IS_NUCLEAR = "" Else Type49_2.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' The dimension columns are copied one by one into fields of the same
                        ' name. Each value converts implicitly from the reader's Object to the
                        ' field's type.
                        Type49_2.E1 = DBDataReader("E1")
                        Type49_2.a = DBDataReader("a")
                        Type49_2.BB = DBDataReader("BB")
                        Type49_2.t = DBDataReader("t")
                        Type49_2.vFF = DBDataReader("vFF")
                        Type49_2.B = DBDataReader("B")
                        Type49_2.s = DBDataReader("s")
                        Type49_2.c = DBDataReader("c")
                        Type49_2.D2 = DBDataReader("D2")
                        Type49_2.e = DBDataReader("e")
                        Type49_2.F = DBDataReader("F")
                        Return Type49_2
                        '### -----------------------------------------------------------------------
                    Else
                        ' The method name comes from reflection, so this block can be pasted
                        ' unchanged into every loader and still report the right function, for
                        ' example "LiDB_GetType49_2".
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The message holds the caller's full article number, even though only its
                        ' first six characters went into the query, plus the executed SQL text.
                        ' This lets the failing lookup be traced from the message alone.
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE51 row. The whole article number is passed to strSqlSelect as the key,
        ''' which applies to every function below this point as well.
        ''' </summary>
        Public Function LiDB_GetType51(ByVal strArtNo As String) As TypeStructs.TYPE51
            ' This command is read later for the error message and disposed by the Using block
            ' that follows, as in the first loader.
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type51 As New TypeStructs.TYPE51
                        Type51.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type51.CAT_METRIC = "" Else Type51.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type51.CAT_IMPERIAL = "" Else Type51.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type51.IS_NUCLEAR = "" Else Type51.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' A NULL in any of these dimension columns is not replaced, unlike the
                        ' catalog columns above. Each of these columns is expected to hold a value
                        ' for every TYPE51 part.
                        Type51.e = DBDataReader("e")
                        Type51.a1 = DBDataReader("a1")
                        Type51.c = DBDataReader("c")
                        Type51.B = DBDataReader("B")
                        Type51.s = DBDataReader("s")
                        Type51.a2 = DBDataReader("a2")
                        Type51.d = DBDataReader("d")
                        Type51.D1 = DBDataReader("D1")
                        Return Type51
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The not-found error has the same format as in the other loaders, with
                        ' this function's name inserted by reflection.
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE52 row. It reads the same columns as TYPE51 except that a2 is absent and
        ''' l and D2 are added.
        ''' </summary>
        Public Function LiDB_GetType52(ByVal strArtNo As String) As TypeStructs.TYPE52
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type52 As New TypeStructs.TYPE52
                        Type52.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type52.CAT_METRIC = "" Else Type52.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type52.CAT_IMPERIAL = "" Else Type52.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type52.IS_NUCLEAR = "" Else Type52.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' Column names here must match the SELECT produced for this type. Fields
                        ' and columns share names one for one in this function.
                        Type52.e = DBDataReader("e")
                        Type52.a1 = DBDataReader("a1")
                        Type52.c = DBDataReader("c")
                        Type52.B = DBDataReader("B")
                        Type52.s = DBDataReader("s")
                        Type52.l = DBDataReader("l")
                        Type52.d = DBDataReader("d")
                        Type52.D1 = DBDataReader("D1")
                        Type52.D2 = DBDataReader("D2")
                        Return Type52
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' If no row is found, EPart3DdataDB is thrown. Callers never receive a
                        ' partly filled TYPE52.
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE53_19 row, which holds the most dimension columns of any loader in this
        ''' group.
        ''' </summary>
        Public Function LiDB_GetType53_19(ByVal strArtNo As String) As TypeStructs.TYPE53_19
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type53_19 As New TypeStructs.TYPE53_19
                        Type53_19.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type53_19.CAT_METRIC = "" Else Type53_19.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type53_19.CAT_IMPERIAL = "" Else Type53_19.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type53_19.IS_NUCLEAR = "" Else Type53_19.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' Lowercase and uppercase names such as f1 and F, or l and L2, are
                        ' separate columns and separate fields. The one-to-one mapping depends on
                        ' the SELECT returning each of them under exactly these names.
                        Type53_19.c = DBDataReader("c")
                        Type53_19.F = DBDataReader("F")
                        Type53_19.s = DBDataReader("s")
                        Type53_19.l = DBDataReader("l")
                        Type53_19.h = DBDataReader("h")
                        Type53_19.E1 = DBDataReader("E1")
                        Type53_19.a1 = DBDataReader("a1")
                        Type53_19.f1 = DBDataReader("f1")
                        Type53_19.H1 = DBDataReader("H1")
                        Type53_19.L2 = DBDataReader("L2")
                        Type53_19.D2 = DBDataReader("D2")
                        Type53_19.d21 = DBDataReader("d21")
                        ' The last dimension column, n1, is copied directly like the others, with
                        ' no DBNull check.
                        Type53_19.n1 = DBDataReader("n1")
                        Return Type53_19
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE53_29 row. Here one field does not share its column's name.
        ''' </summary>
        Public Function LiDB_GetType53_29(ByVal strArtNo As String) As TypeStructs.TYPE53_29
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type53_29 As New TypeStructs.TYPE53_29
                        Type53_29.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type53_29.CAT_METRIC = "" Else Type53_29.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type53_29.CAT_IMPERIAL = "" Else Type53_29.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type53_29.IS_NUCLEAR = "" Else Type53_29.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        Type53_29.c = DBDataReader("c")
                        Type53_29.F = DBDataReader("F")
                        Type53_29.d = DBDataReader("d")
                        Type53_29.D2 = DBDataReader("D2")
                        Type53_29.D1 = DBDataReader("D1")
                        ' Field f_s is filled from column "f1". Renaming either side means this
                        ' line must be changed, because the name-based match no longer holds here.
                        Type53_29.f_s = DBDataReader("f1")
                        Type53_29.s = DBDataReader("s")
                        Type53_29.h = DBDataReader("h")
                        Type53_29.a = DBDataReader("a")
                        Type53_29.z = DBDataReader("z")
                        Type53_29.B = DBDataReader("B")
                        Type53_29.g = DBDataReader("g")
                        Type53_29.n = DBDataReader("n")
                        ' Ages is copied straight from the reader, like the single-letter
                        ' dimension columns above it.
                        Type53_29.Ages = DBDataReader("Ages")
                        Return Type53_29
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The not-found branch matches the other loaders. The SQL text in the
                        ' message is the one strSqlSelect built from the full article number.
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE54_19 row with four dimension columns. Its column set is the same as
        ''' TYPE54_29's, but the thickness goes into a field named s.
        ''' </summary>
        Public Function LiDB_GetType54_19(ByVal strArtNo As String) As TypeStructs.TYPE54_19
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type54_19 As New TypeStructs.TYPE54_19
                        Type54_19.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type54_19.CAT_METRIC = "" Else Type54_19.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type54_19.CAT_IMPERIAL = "" Else Type54_19.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type54_19.IS_NUCLEAR = "" Else Type54_19.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' Rmin and Rmax are copied as two separate values. This code does not
                        ' check their order.
                        Type54_19.s = DBDataReader("s")
                        Type54_19.l = DBDataReader("l")
                        Type54_19.Rmin = DBDataReader("Rmin")
                        Type54_19.Rmax = DBDataReader("Rmax")
                        Return Type54_19
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE54_29 row. It reads the same four columns as TYPE54_19.
        ''' </summary>
        Public Function LiDB_GetType54_29(ByVal strArtNo As String) As TypeStructs.TYPE54_29
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type54_29 As New TypeStructs.TYPE54_29
                        Type54_29.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type54_29.CAT_METRIC = "" Else Type54_29.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type54_29.CAT_IMPERIAL = "" Else Type54_29.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type54_29.IS_NUCLEAR = "" Else Type54_29.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' The "s" column is stored in field Sx, so code that moves between
                        ' TYPE54_19 and TYPE54_29 must use s on one record and Sx on the other.
                        Type54_29.Sx = DBDataReader("s")
                        Type54_29.l = DBDataReader("l")
                        Type54_29.Rmin = DBDataReader("Rmin")
                        Type54_29.Rmax = DBDataReader("Rmax")
                        Return Type54_29
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE54_39 row, which reads only the two columns s and l besides the common
        ''' ones.
        ''' </summary>
        Public Function LiDB_GetType54_39(ByVal strArtNo As String) As TypeStructs.TYPE54_39
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type54_39 As New TypeStructs.TYPE54_39
                        Type54_39.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type54_39.CAT_METRIC = "" Else Type54_39.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type54_39.CAT_IMPERIAL = "" Else Type54_39.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type54_39.IS_NUCLEAR = "" Else Type54_39.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' Only s and l are copied. Any other fields TYPE54_39 may declare keep
                        ' their default values.
                        Type54_39.s = DBDataReader("s")
                        Type54_39.l = DBDataReader("l")
                        Return Type54_39
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns the TYPE55 row, which reads only TypNr and the three catalog columns. It is
        ''' effectively an existence check plus catalog lookup for that type.
        ''' </summary>
        Public Function LiDB_GetType55(ByVal strArtNo As String) As TypeStructs.TYPE55
            Dim DBCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
            Using (DBCommand)
                Using DBDataReader As DbDataReader = CreateDbDataReader(DBCommand)
                    If DBDataReader.Read Then
                        ' read data successfull
                        '### -----------------------------------------------------------------------
                        Dim Type55 As New TypeStructs.TYPE55
                        Type55.TypNr = DBDataReader("TypNr")

                        If IsDBNull(DBDataReader("CAT_METRIC")) Then Type55.CAT_METRIC = "" Else Type55.CAT_METRIC = DBDataReader("CAT_METRIC")

                        If IsDBNull(DBDataReader("CAT_IMPERIAL")) Then Type55.CAT_IMPERIAL = "" Else Type55.CAT_IMPERIAL = DBDataReader("CAT_IMPERIAL")

                        If IsDBNull(DBDataReader("IS_NUCLEAR")) Then Type55.IS_NUCLEAR = "" Else Type55.IS_NUCLEAR = DBDataReader("IS_NUCLEAR")

                        ' The returned record carries no dimension values from the database. Any
                        ' other fields of TYPE55 stay at their defaults.
                        Return Type55
                        '### -----------------------------------------------------------------------
                    Else
                        Dim ThisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' As in every loader here, a missing row ends in EPart3DdataDB. The reader
                        ' and command are still disposed by the enclosing Using blocks.
                        Throw New EPart3DdataDB("Function " & ThisMethod & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & DBCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

#End Region

    End Class

End Module
