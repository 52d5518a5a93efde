' Loads one catalogue row from the parts database into a typed record. There is one function for
' each of the types 37, 39, 40, 41_1, 41_3, 42, 42_00, 42_17 and 43. Each function passes
' strSqlSelect(strArtNo) to the class's CreateDbCommandObject, opens a reader through
' CreateDbDataReader, copies the first row's columns into a new record and returns it. The text
' columns CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR turn NULL into an empty string, while TypNr and
' every dimension column are converted directly. When the query returns no row, the function
' throws an EPart3DdataDB exception naming the function, the article number and the SQL text.
Imports System.Data.Common

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Partial Module GlobalDbVar

 Partial Public MustInherit Class CustomPart3DdataDB
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType37(ByVal strArtNo As String) As TYPE37
      ' The command is disposed when this block ends, also when the not-found exception below
      ' leaves it. The article number reaches the query only through the strSqlSelect call.
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         ' The reader sits inside the command's Using, so it is disposed first and the command
         ' afterwards, on both the return path and the throw path.
         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' Only the first row is used. If several rows match the article number, the extra rows
            ' are ignored without error, so duplicates in the table resolve to whichever row the
            ' query returns first.
            If dbReader.Read Then
               Dim templ_Type37 As New TYPE37
               With templ_Type37
                  ' TypNr has no DBNull check, so a NULL here makes CType throw
                  ' InvalidCastException instead of the not-found exception. A column name absent
                  ' from the result makes the reader's indexer throw as well.
                  .TypNr = CType(dbReader("TypNr"), String)
                  ' Each of these three text columns maps NULL to an empty string. A row with
                  ' CAT_METRIC NULL and CAT_IMPERIAL ABC yields CAT_METRIC = "" and CAT_IMPERIAL =
                  ' ABC, so callers cannot tell a NULL from a stored empty string.
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' Dimensions are converted with CType to Double through the VB runtime
                  ' conversion, so an integer 25 becomes 25.0 and a decimal 12.5 stays 12.5. None
                  ' of these columns has a DBNull check, so a NULL in any of them throws
                  ' InvalidCastException.
                  .DA = CType(dbReader("DA"), Double)
                  .a = CType(dbReader("a"), Double)
                  .c = CType(dbReader("c"), Double)
                  .m = CType(dbReader("m"), Double)
                  .e = CType(dbReader("e"), Double)
                  .B = CType(dbReader("B"), Double)
                  .EB = CType(dbReader("EB"), Double)
                  .h = CType(dbReader("h"), Double)
                  .k = CType(dbReader("k"), Double)
                  .P = CType(dbReader("P"), Double)
                  .b1 = CType(dbReader("b1"), Double)
                  .v = CType(dbReader("v"), Double)
                  .w = CType(dbReader("w"), Double)
                  .B4 = CType(dbReader("B4"), Double)
               End With
               Return templ_Type37
            Else
               ' This branch runs only when the query returned no rows. The resource format
               ' receives the current method name (here LiDB_GetType37), the article number, a
               ' line break and the executed SQL text, so the message shows which query found
               ' nothing.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType39(ByVal strArtNo As String) As TYPE39
      ' Same flow as LiDB_GetType37. The call passes only the article number to strSqlSelect, with
      ' no argument that names the record type being built.
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' An empty result skips the whole With block and goes straight to the not-found
            ' exception, so no partly filled record is ever returned.
            If dbReader.Read Then
               Dim templ_Type39 As New TYPE39
               With templ_Type39
                  .TypNr = CType(dbReader("TypNr"), String)
                  ' The NULL-to-empty-string handling for these three columns is identical in
                  ' every function of this file.
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' Only four dimension columns are read for this type. Any other columns in the
                  ' row are ignored.
                  .a = CType(dbReader("a"), Double)
                  .B = CType(dbReader("B"), Double)
                  .d = CType(dbReader("d"), Double)
                  .m = CType(dbReader("m"), Double)
               End With
               Return templ_Type39
            Else
               ' GetCurrentMethod.Name yields LiDB_GetType39 here, so each function's error
               ' message names its own function without a hard-coded string.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType40(ByVal strArtNo As String) As TYPE40
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' One Read call both tests for a row and positions the reader on it, so the column
            ' lookups below see that first row.
            If dbReader.Read Then
               Dim templ_Type40 As New TYPE40
               With templ_Type40
                  .TypNr = CType(dbReader("TypNr"), String)
                  ' A NULL category or flag never fails this lookup, unlike a NULL in B, D2 or DA.
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' Values are looked up by column name, so the column order in the result does
                  ' not matter.
                  .B = CType(dbReader("B"), Double)
                  .D2 = CType(dbReader("D2"), Double)
                  .DA = CType(dbReader("DA"), Double)
               End With
               Return templ_Type40
            Else
               ' The exception propagates out of both Using blocks after they dispose the reader
               ' and the command. The caller receives only the error and no record.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType41_1(ByVal strArtNo As String) As TYPE41_1
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' No row means the not-found exception, not a record with zeroed dimensions.
            If dbReader.Read Then
               Dim templ_Type41_1 As New TYPE41_1
               With templ_Type41_1
                  .TypNr = CType(dbReader("TypNr"), String)
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' All six dimensions are required. If any one of these names is missing from the
                  ' result, the whole lookup fails rather than leaving that field at its default.
                  .a = CType(dbReader("a"), Double)
                  .h = CType(dbReader("h"), Double)
                  .c = CType(dbReader("c"), Double)
                  .g = CType(dbReader("g"), Double)
                  .r = CType(dbReader("r"), Double)
                  .t = CType(dbReader("t"), Double)
               End With
               Return templ_Type41_1
            Else
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType41_3(ByVal strArtNo As String) As TYPE41_3
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' The record is built only after Read succeeds, so a failed lookup allocates nothing.
            If dbReader.Read Then
               Dim templ_Type41_3 As New TYPE41_3
               With templ_Type41_3
                  .TypNr = CType(dbReader("TypNr"), String)
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' The dimensions are read in the field order shown. A failure on any column
                  ' stops the function before the record is returned.
                  .e = CType(dbReader("e"), Double)
                  .r = CType(dbReader("r"), Double)
                  .RA = CType(dbReader("RA"), Double)
                  .R1 = CType(dbReader("R1"), Double)
                  .t = CType(dbReader("t"), Double)
                  .c = CType(dbReader("c"), Double)
                  .g = CType(dbReader("g"), Double)
                  ' The fields a1 and a2 are filled from columns named Alpha1 and Alpha2. Every
                  ' other field in this file matches its column name, so a rename on either side
                  ' must keep this mapping in step.
                  .a1 = CType(dbReader("Alpha1"), Double)
                  .a2 = CType(dbReader("Alpha2"), Double)
               End With
               Return templ_Type41_3
            Else
               ' Same message layout as the other functions, with LiDB_GetType41_3 as the method
               ' name.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType42(ByVal strArtNo As String) As TYPE42
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' As in the other functions, a successful Read leads to exactly one record and no loop
            ' over further rows.
            If dbReader.Read Then
               Dim templ_Type42 As New TYPE42
               With templ_Type42
                  .TypNr = CType(dbReader("TypNr"), String)
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' Six required Double columns, with no NULL checks. The Double conversion also
                  ' parses a numeric string column, so a value such as 40 stored as text becomes
                  ' 40.0.
                  .B = CType(dbReader("B"), Double)
                  .s = CType(dbReader("s"), Double)
                  .c = CType(dbReader("c"), Double)
                  .D2 = CType(dbReader("D2"), Double)
                  .e = CType(dbReader("e"), Double)
                  .F = CType(dbReader("F"), Double)
               End With
               Return templ_Type42
            Else
               ' The SQL text in the message comes from dbCmd.CommandText, the command actually
               ' executed, not from a second call to strSqlSelect.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType42_00(ByVal strArtNo As String) As TYPE42_00
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' Reading the first row only, as elsewhere in this file.
            If dbReader.Read Then
               Dim templ_Type42_00 As New TYPE42_00
               With templ_Type42_00
                  .TypNr = CType(dbReader("TypNr"), String)
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' Only three dimensions are needed for this type. An absent B, t or OD column
                  ' throws instead of defaulting.
                  .B = CType(dbReader("B"), Double)
                  .t = CType(dbReader("t"), Double)
                  .OD = CType(dbReader("OD"), Double)
               End With
               Return templ_Type42_00
            Else
               ' Not-found error with LiDB_GetType42_00 as the method name.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType42_17(ByVal strArtNo As String) As TYPE42_17
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' A single matching row is expected. Any further rows are left unread when the reader
            ' is disposed.
            If dbReader.Read Then
               Dim templ_Type42_17 As New TYPE42_17
               With templ_Type42_17
                  .TypNr = CType(dbReader("TypNr"), String)
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' The columns are fetched by name one at a time. A NULL in any of these six
                  ' throws before the record is returned, so callers never see a partly filled
                  ' record.
                  .e = CType(dbReader("e"), Double)
                  .B = CType(dbReader("B"), Double)
                  .g = CType(dbReader("g"), Double)
                  .F = CType(dbReader("F"), Double)
                  .s = CType(dbReader("s"), Double)
                  .a = CType(dbReader("a"), Double)
               End With
               Return templ_Type42_17
            Else
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
   Public Function LiDB_GetType43(ByVal strArtNo As String) As TYPE43
      Using dbCmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))

         Using dbReader As DbDataReader = Me.CreateDbDataReader(dbCmd)
            ' As in the other functions, Read returning False means no matching row and leads to
            ' the Else branch below.
            If dbReader.Read Then
               Dim templ_Type43 As New TYPE43
               With templ_Type43
                  .TypNr = CType(dbReader("TypNr"), String)
                  If IsDBNull(dbReader("CAT_METRIC")) Then
                     .CAT_METRIC = ""
                  Else
                     .CAT_METRIC = CType(dbReader("CAT_METRIC"), String)
                  End If
                  If IsDBNull(dbReader("CAT_IMPERIAL")) Then
                     .CAT_IMPERIAL = ""
                  Else
                     .CAT_IMPERIAL = CType(dbReader("CAT_IMPERIAL"), String)
                  End If
                  If IsDBNull(dbReader("IS_NUCLEAR")) Then
                     .IS_NUCLEAR = ""
                  Else
                     .IS_NUCLEAR = CType(dbReader("IS_NUCLEAR"), String)
                  End If
                  ' Nine dimension columns are read, the most after type 37. Each must be present
                  ' and non-NULL, or the conversion throws.
                  .a = CType(dbReader("a"), Double)
                  .B = CType(dbReader("B"), Double)
                  .s = CType(dbReader("s"), Double)
                  .c = CType(dbReader("c"), Double)
                  .C1 = CType(dbReader("C1"), Double)
                  .D1 = CType(dbReader("D1"), Double)
                  .D2 = CType(dbReader("D2"), Double)
                  .e = CType(dbReader("e"), Double)
                  .F = CType(dbReader("F"), Double)
               End With
               Return templ_Type43
            Else
               ' Not-found error reporting LiDB_GetType43, the article number and the executed SQL
               ' text.
               Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, Reflection.MethodBase.GetCurrentMethod.Name, strArtNo, vbNewLine, dbCmd.CommandText))
            End If
         End Using
      End Using
   End Function
   ' ------------------------------------------------------------------------
 End Class   ' =============================================================


End Module
