' Nine readers, each fetching one catalogue row by article number and copying its columns into the
' matching TypeStructs structure; the code is compiled only when the IS_VELVAVEX symbol is
' defined. Every reader takes the same path: strSqlSelect builds the query text from the article
' number, CreateDbCommandObject wraps it in a command, and CreateDbDataReader runs it. The first
' row is then mapped column by column. The three shared text columns (CAT_METRIC, CAT_IMPERIAL,
' IS_NUCLEAR) turn DBNull into an empty string, while the measure columns are copied as they come.
' When no row exists, an EPart3DdataDB naming the method, the article number and the SQL is thrown
' instead of returning a value.
Imports System.Data.Common
Imports System.Reflection


#If IS_VELVAVEX Then
Partial Friend Module GlobalDbVar


Partial Public MustInherit Class CustomPart3DdataDB


#Region "modified VELVAVEX functions"



  '****************************************************************************
  '
  ' Type 202  -  Konseole und formgepresste Winkel
  '
  '****************************************************************************
  Public Function LiDB_GetType202(ByVal strArtNo As String) As TypeStructs.TYPE202

    ' The command wraps the SQL that strSqlSelect builds from the article number. The nested Using
    ' blocks dispose the reader before the command, and both are released even when the not-found
    ' exception below leaves the function.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      ' Creating the reader executes the query. Nothing is read until Read is called below.
      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        ' Read moves to the first row only. Any further rows the query returns are ignored, so the
        ' first matching row wins when an article number is duplicated.
        If dbDataReader.Read Then

          ' TypNr is converted without a DBNull check, so a null in this column makes CStr throw
          ' rather than yield an empty string.
          LiDB_GetType202.TypNr = CStr(dbDataReader("TypNr"))

          ' A null catalogue column becomes an empty string. Callers therefore see "" both for a
          ' missing value and for a stored empty text.
          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType202.CAT_METRIC = ""
          Else
            LiDB_GetType202.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType202.CAT_IMPERIAL = ""
          Else
            LiDB_GetType202.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType202.IS_NUCLEAR = ""
          Else
            LiDB_GetType202.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' The measure columns are assigned straight from the reader's Object value with no
          ' DBNull check. Any conversion happens on assignment to the structure field, so a null
          ' here is not replaced by a default the way the three text columns are. A column name
          ' the query does not return makes the reader's indexer throw.
          LiDB_GetType202.e = dbDataReader("e")
          LiDB_GetType202.r = dbDataReader("r")
          LiDB_GetType202.F = dbDataReader("F")
          LiDB_GetType202.h = dbDataReader("h")
          LiDB_GetType202.SG = dbDataReader("SG")
          LiDB_GetType202.k = dbDataReader("k")
          LiDB_GetType202.a = dbDataReader("a")

        Else
          ' The function name is the implicit return variable and is set here before throwing.
          ' Callers only ever receive the exception.
          LiDB_GetType202 = Nothing
          ' For Type 202 the message gets four arguments in this order: the running method's name,
          ' e.g. LiDB_GetType202, then the article number, a line break and the full command text.
          ' The command text is read while the command is still inside its Using block.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 209  -  Abstandshalter DIN 2307: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType209(ByVal strArtNo As String) As TypeStructs.TYPE209

    ' Same one-row lookup as Type 202. The resulting structure gets r, F, SG and k in addition to
    ' the shared columns.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        ' Without a row, control jumps to the exception branch and no partial structure is
        ' returned.
        If dbDataReader.Read Then

          LiDB_GetType209.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType209.CAT_METRIC = ""
          Else
            LiDB_GetType209.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType209.CAT_IMPERIAL = ""
          Else
            LiDB_GetType209.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType209.IS_NUCLEAR = ""
          Else
            LiDB_GetType209.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' Only four measure columns are read for this spacer type, so its query needs to return
          ' r, F, SG and k besides TypNr and the three text columns.
          LiDB_GetType209.r = dbDataReader("r")
          LiDB_GetType209.F = dbDataReader("F")
          LiDB_GetType209.SG = dbDataReader("SG")
          LiDB_GetType209.k = dbDataReader("k")
        Else
          LiDB_GetType209 = Nothing
          ' GetCurrentMethod reports LiDB_GetType209 here, which tells the reader of the error
          ' message which type table was searched.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 21  -  Abstandshalter DIN 2052 usw: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType21(ByVal strArtNo As String) As TypeStructs.TYPE21

    ' Type 21 uses the same command, reader and not-found pattern. Its measures are x, a, e, B and
    ' h.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType21.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType21.CAT_METRIC = ""
          Else
            LiDB_GetType21.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType21.CAT_IMPERIAL = ""
          Else
            LiDB_GetType21.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType21.IS_NUCLEAR = ""
          Else
            LiDB_GetType21.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' Five measure columns are copied here. Type 21 shares x, a, e and h with Type 22 but
          ' reads B instead of c, r, SG and D2.
          LiDB_GetType21.x = dbDataReader("x")
          LiDB_GetType21.a = dbDataReader("a")
          LiDB_GetType21.e = dbDataReader("e")
          LiDB_GetType21.B = dbDataReader("B")
          LiDB_GetType21.h = dbDataReader("h")
        Else
          LiDB_GetType21 = Nothing
          ' The article number and SQL in the message let a missing Type 21 row be traced back to
          ' the exact query that was executed.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 22  -  Blendringflansch, geschweisst: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType22(ByVal strArtNo As String) As TypeStructs.TYPE22

    ' Type 22 runs the same single-row lookup and fills eight measure fields, the most of any type
    ' here except 27_2.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType22.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType22.CAT_METRIC = ""
          Else
            LiDB_GetType22.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType22.CAT_IMPERIAL = ""
          Else
            LiDB_GetType22.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType22.IS_NUCLEAR = ""
          Else
            LiDB_GetType22.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' The order of these assignments does not matter, since each one reads its own column by
          ' name. Adding a field only requires another line naming that column.
          LiDB_GetType22.h = dbDataReader("h")
          LiDB_GetType22.c = dbDataReader("c")
          LiDB_GetType22.r = dbDataReader("r")
          LiDB_GetType22.SG = dbDataReader("SG")
          LiDB_GetType22.D2 = dbDataReader("D2")
          LiDB_GetType22.a = dbDataReader("a")
          LiDB_GetType22.e = dbDataReader("e")
          LiDB_GetType22.x = dbDataReader("x")
        Else
          LiDB_GetType22 = Nothing
          ' Reached when the query returns no row for the article number. The formatted message
          ' places the SQL on its own line through the vbNewLine argument.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 25  -  Instrumentenstutzen rund: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType25(ByVal strArtNo As String) As TypeStructs.TYPE25

    ' Type 25 follows the same lookup pattern and reads the fewest measures of all the readers.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType25.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType25.CAT_METRIC = ""
          Else
            LiDB_GetType25.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType25.CAT_IMPERIAL = ""
          Else
            LiDB_GetType25.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType25.IS_NUCLEAR = ""
          Else
            LiDB_GetType25.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' Only x, a and h are taken from the row. Other columns the query may return are left
          ' untouched.
          LiDB_GetType25.x = dbDataReader("x")
          LiDB_GetType25.a = dbDataReader("a")
          LiDB_GetType25.h = dbDataReader("h")
        Else
          LiDB_GetType25 = Nothing
          ' The not-found path is identical to the other readers. Only the method name in the
          ' message differs.
          Throw New EPart3DdataDB(
           String.Format(
             My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
             System.Reflection.MethodInfo.GetCurrentMethod().Name,
             strArtNo,
             vbNewLine,
             myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 26  -  Blendtrennwand - Pressbehaelterbau: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType26(ByVal strArtNo As String) As TypeStructs.TYPE26

    ' Type 26 uses the same lookup pattern, and its measure set is a, B, D2, h and x.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType26.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType26.CAT_METRIC = ""
          Else
            LiDB_GetType26.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType26.CAT_IMPERIAL = ""
          Else
            LiDB_GetType26.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType26.IS_NUCLEAR = ""
          Else
            LiDB_GetType26.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' Each value is copied as the provider returns it, so its numeric type depends on the
          ' column type in the database, not on this code.
          LiDB_GetType26.a = dbDataReader("a")
          LiDB_GetType26.B = dbDataReader("B")
          LiDB_GetType26.D2 = dbDataReader("D2")
          LiDB_GetType26.h = dbDataReader("h")
          LiDB_GetType26.x = dbDataReader("x")
        Else
          LiDB_GetType26 = Nothing
          ' A missing Type 26 row surfaces as EPart3DdataDB, just like every other reader here.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 27_2  -  Lochplattenzylinderrost: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType27_2(ByVal strArtNo As String) As TypeStructs.TYPE27_2

    ' Type 27_2 follows the same lookup and reads ten measure columns, the widest mapping in this
    ' group.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType27_2.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType27_2.CAT_METRIC = ""
          Else
            LiDB_GetType27_2.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType27_2.CAT_IMPERIAL = ""
          Else
            LiDB_GetType27_2.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType27_2.IS_NUCLEAR = ""
          Else
            LiDB_GetType27_2.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' Column names with the same letter but different case, D1, D2 and d3, are each looked
          ' up by their own name. Names that differ only in case are not present, so the mapping
          ' is one column per field.
          LiDB_GetType27_2.e = dbDataReader("e")
          LiDB_GetType27_2.h = dbDataReader("h")
          LiDB_GetType27_2.c = dbDataReader("c")
          LiDB_GetType27_2.F = dbDataReader("F")
          LiDB_GetType27_2.f1 = dbDataReader("f1")
          LiDB_GetType27_2.r = dbDataReader("r")
          LiDB_GetType27_2.D1 = dbDataReader("D1")
          LiDB_GetType27_2.D2 = dbDataReader("D2")
          LiDB_GetType27_2.d3 = dbDataReader("d3")
          LiDB_GetType27_2.s = dbDataReader("s")
        Else
          LiDB_GetType27_2 = Nothing
          ' Thrown when the query yields no row. The message includes the SQL built for this
          ' article number.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 27_9  -  konische Rost
  '
  '****************************************************************************
  Public Function LiDB_GetType27_9(ByVal strArtNo As String) As TypeStructs.TYPE27_9

    ' Type 27_9 uses the same pattern, and its measures are a subset of Type 27_2: c, F, r, D1, D2
    ' and s, without e, h, f1 or d3.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType27_9.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType27_9.CAT_METRIC = ""
          Else
            LiDB_GetType27_9.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType27_9.CAT_IMPERIAL = ""
          Else
            LiDB_GetType27_9.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType27_9.IS_NUCLEAR = ""
          Else
            LiDB_GetType27_9.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' The six columns read here share their names with Type 27_2, so both types can be
          ' served by tables with matching column names.
          LiDB_GetType27_9.c = dbDataReader("c")
          LiDB_GetType27_9.F = dbDataReader("F")
          LiDB_GetType27_9.r = dbDataReader("r")
          LiDB_GetType27_9.D1 = dbDataReader("D1")
          LiDB_GetType27_9.D2 = dbDataReader("D2")
          LiDB_GetType27_9.s = dbDataReader("s")
        Else
          LiDB_GetType27_9 = Nothing
          ' Same not-found handling: the result is never returned without a matching row.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function


  '****************************************************************************
  '
  ' Type 28  -  Ovalflansche: Tabelle
  '
  '****************************************************************************
  Public Function LiDB_GetType28(ByVal strArtNo As String) As TypeStructs.TYPE28

    ' Type 28 uses the same lookup pattern and reads a, B, d, e, h and s.
    Using myDbCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))

      Using dbDataReader As DbDataReader = CreateDbDataReader(myDbCommand)

        If dbDataReader.Read Then

          LiDB_GetType28.TypNr = CStr(dbDataReader("TypNr"))

          If IsDBNull(dbDataReader("CAT_METRIC")) Then
            LiDB_GetType28.CAT_METRIC = ""
          Else
            LiDB_GetType28.CAT_METRIC = CStr(dbDataReader("CAT_METRIC"))
          End If

          If IsDBNull(dbDataReader("CAT_IMPERIAL")) Then
            LiDB_GetType28.CAT_IMPERIAL = ""
          Else
            LiDB_GetType28.CAT_IMPERIAL = CStr(dbDataReader("CAT_IMPERIAL"))
          End If

          If IsDBNull(dbDataReader("IS_NUCLEAR")) Then
            LiDB_GetType28.IS_NUCLEAR = ""
          Else
            LiDB_GetType28.IS_NUCLEAR = CStr(dbDataReader("IS_NUCLEAR"))
          End If

          ' These six measures are copied without null checks, unlike the three text columns
          ' above.
          LiDB_GetType28.a = dbDataReader("a")
          LiDB_GetType28.B = dbDataReader("B")
          LiDB_GetType28.d = dbDataReader("d")
          LiDB_GetType28.e = dbDataReader("e")
          LiDB_GetType28.h = dbDataReader("h")
          LiDB_GetType28.s = dbDataReader("s")
        Else
          LiDB_GetType28 = Nothing
          ' The last reader ends like the others. A missing row always raises EPart3DdataDB built
          ' from the shared resource format string.
          Throw New EPart3DdataDB(
            String.Format(
              My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3,
              System.Reflection.MethodInfo.GetCurrentMethod().Name,
              strArtNo,
              vbNewLine,
              myDbCommand.CommandText))
        End If
      End Using
    End Using

  End Function

#End Region


End Class


End Module
#End If
