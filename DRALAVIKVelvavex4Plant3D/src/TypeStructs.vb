''' <summary>
''' One record Structure per catalog table family. Each is filled by its LiDB_GetTypeNN reader
''' (GlobalDbVar*.vb, CustomPart3DdataDB.vb) and read by the LiTypeNN generator. Value types, so a
''' reader may fill a local or its own return value without New.
''' </summary>
Module TypeStructs
    ' LiDB_GetType3L (GlobalDbVar.TypeNoList.vb)
    Public Structure TYPE3L
        ''' <summary>
        ''' Every structure in this module starts with this same four-string line. In a Structure
        ''' these strings start as Nothing, not "", until a reader assigns them. So a generator that
        ''' calls .Trim or .Length on a record that was never filled throws, while
        ''' String.IsNullOrEmpty accepts both states. IS_NUCLEAR is text, not Boolean, so any test
        ''' of it is a string comparison.
        ''' </summary>
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' Double fields in a fresh record read 0. A column the reader never sets therefore gives
        ''' the generator a plain 0 rather than an error, and that 0 cannot be told apart from a
        ''' real catalog 0.
        ''' </summary>
        Public DA, B1, F, N As Double
    End Structure

    ' LiDB_GetType11 (GlobalDbVar.TypeNoList.vb)
    Public Structure TYPE11
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' When a record is passed ByVal, the whole Structure is copied, all twenty fields here
        ''' included. A generator that changes rec.l on its copy leaves the caller's record
        ''' unchanged; only a ByRef parameter shares the change.
        ''' </summary>
        Public a, l, DL, DL1, c, x, h, P, O, F, t1, e, d, g, m, z As Double
    End Structure

    ' LiDB_GetType12_9 (GlobalDbVar.Types12To19.vb)
    Public Structure TYPE12_9
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' Visual Basic ignores case in identifiers. A name here must differ from every other by
        ''' more than case: adding b beside B in this record is a duplicate-declaration error, and
        ''' code that writes rec.w or rec.W reaches the same field.
        ''' </summary>
        Public l, B, w, r, s, D2, y, n, x As Double
    End Structure

    ' LiDB_GetType16_15 (GlobalDbVar.Types12To19.vb)
    Public Structure TYPE16_15
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a1, F, b1, t, k, l, s, A, N, Z, C, H, O, P, t1 As Double
        Public aa1, bb1 As Double
        ''' <summary>
        ''' count is the only Integer in this record. Assigning a Double to it fails to compile
        ''' under Option Strict On. With Option Strict Off the value is rounded to nearest with
        ''' halves to even, so 2.5 stores 2 and 3.5 stores 4.
        ''' </summary>
        Public count As Integer
    End Structure

    ' LiDB_GetType16_25 (GlobalDbVar.Types12To19.vb)
    Public Structure TYPE16_25
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' With forty Double fields this is one of the largest records, and every copy moves all of
        ''' them. Passing it ByRef, or reading the fields into locals once, avoids repeated copies
        ''' inside a loop. D1 and d3 are separate fields only because their digits differ.
        ''' </summary>
        Public a, B, b1, c, d, D1, D2, d3, D4, e, F, g, h, i, j, k As Double
        Public k1, l, m, n, O, P, p1, Q, r, R1, R2, R3, R4, RD, s, SG As Double
        Public t, U, v, w, x, X1, y, z As Double
    End Structure

    ' LiDB_GetType18 (GlobalDbVar.Types12To19.vb)
    Public Structure TYPE18
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public E, X1, B_G, W1, L, A, k1, k2, O, h, x, sm_SW, d2, smp_B2, la_B, d3 As Double
        ''' <summary>
        ''' GRADE is stored as a Double like the other values, so any comparison with it is numeric.
        ''' TYPE19 declares its own GRADE field, and the two records cannot be swapped for each
        ''' other even where field names agree.
        ''' </summary>
        Public R, s, GRADE As Double
    End Structure

    ' LiDB_GetType19 (GlobalDbVar.Types12To19.vb)
    Public Structure TYPE19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public E, l, A, k1, k2, O, h, x, B_G, U, U1, U2, t3, X_KS, Z3, D1 As Double
        Public D2, D3, Pt, Pt1, GRADE As Double
    End Structure

    ' LiDB_GetType19_G (GlobalDbVar.Types12To19.vb)
    Public Structure TYPE19_G
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public A, B, t, U, C, R, s, d1, d3, J, dAS, EF, GewG, V, SG, SW As Double
        ''' <summary>
        ''' Referenz is the only extra String field in this record. It starts as Nothing, as the
        ''' header fields do, until the reader sets it.
        ''' </summary>
        Public Referenz As String
    End Structure

    ' LiDB_GetType202 (CustomPart3DdataDB.vb)
    Public Structure TYPE202
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE202 and TYPE209 share r, F, SG and k by name. They are still different types, so a
        ''' helper written for one cannot take the other. The shared values have to be copied field
        ''' by field.
        ''' </summary>
        Public e, r, F, h, SG, k, a As Double
    End Structure

    ' LiDB_GetType209 (CustomPart3DdataDB.vb)
    Public Structure TYPE209
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public r, F, SG, k As Double
    End Structure

    ' LiDB_GetType21 (CustomPart3DdataDB.vb)
    Public Structure TYPE21
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public x, a, e, B, h As Double
    End Structure

    ' LiDB_GetType22 (CustomPart3DdataDB.vb)
    Public Structure TYPE22
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public h, c, r, SG, D2, a, e, x As Double
    End Structure

    ' LiDB_GetType25 (CustomPart3DdataDB.vb)
    Public Structure TYPE25
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public x, a, h As Double
    End Structure

    ' LiDB_GetType26 (CustomPart3DdataDB.vb)
    Public Structure TYPE26
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, D2, h, x As Double
    End Structure

    ' LiDB_GetType27_2 (CustomPart3DdataDB.vb)
    Public Structure TYPE27_2
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, h, c, F, f1, r, D1, D2, d3, s As Double
    End Structure

    ' LiDB_GetType27_9 (CustomPart3DdataDB.vb)
    Public Structure TYPE27_9
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, F, r, D1, D2, s As Double
    End Structure

    ' LiDB_GetType28 (CustomPart3DdataDB.vb)
    Public Structure TYPE28
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, d, e, h, s As Double
    End Structure

    ' LiDB_GetType29 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE29
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public A, B, D, d1, d2, s, t, E, F, LA As Double
    End Structure

    ' LiDB_GetType29_9 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE29_9
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, s, e, a As Double
    End Structure

    ' LiDB_GetType30 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE30
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public d, c, B, r, F, a, SG As Double
    End Structure

    ' LiDB_GetType32 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE32
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, H1, D1, d3, r, k, R1, k1, SG As Double
    End Structure

    ' LiDB_GetType33 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE33
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public d, r, F, c, SG As Double
    End Structure

    ' LiDB_GetType34 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE34
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public L, A, C, B, D, d1, d2, d4, Er, F, s, t1, H, K, N1 As Double
    End Structure

    ' LiDB_GetType35 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE35
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, B, i, PL, Q, F, e As Double
    End Structure

    ' LiDB_GetType36 (GlobalDbVar.Types29To36.vb)
    Public Structure TYPE36
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, a, d, D1, e, s, B5, B7, H8, L12, g, h, HS, HR, b3 As Double
    End Structure

    ' LiDB_GetType37 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE37
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, a, c, m, e, B, EB, h, k, P, b1, v, w, B4 As Double
    End Structure

    ' LiDB_GetType39 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE39
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, d, m As Double
    End Structure

    ' LiDB_GetType40 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE40
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, D2, DA As Double
    End Structure

    ' LiDB_GetType41_1 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE41_1
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, h, c, g, r, t As Double
    End Structure

    ' LiDB_GetType41_3 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE41_3
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, r, RA, R1, t, c, g, a1, a2 As Double
    End Structure

    ' LiDB_GetType42 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE42
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, s, c, D2, e, F As Double
    End Structure

    ' LiDB_GetType4200 (GlobalDbVar.TypeNoList.vb)
    Public Structure TYPE4200
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE4200 and TYPE42_00 differ only by an underscore in the type name, and their readers
        ''' sit in different files. T here and t in TYPE42_00 are the same identifier to the
        ''' compiler. TYPE42_00 also carries OD, which this record lacks.
        ''' </summary>
        Public B, T As Double
    End Structure

    ' LiDB_GetType42_00 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE42_00
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, t, OD As Double
    End Structure

    ' LiDB_GetType42_17 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE42_17
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, B, g, F, s, a As Double
    End Structure

    ' LiDB_GetType__IP (GlobalDbVar.TypeNoList.vb)
    Public Structure TYPE__IP
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, b, B42, T As Double
    End Structure

    ' LiDB_GetType43 (GlobalDbVar.Types37To43.vb)
    Public Structure TYPE43
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, s, c, C1, D1, D2, e, F As Double
    End Structure

    ' LiDB_GetType44 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE44
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, e, a, BE, h, d, c, B, F, s, t, D1, GT As Double
    End Structure

    ' LiDB_GetType44_5 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE44_5
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a1, b1, C1, f1, G1, k1, Q1, U1, s, n2, s1, s2, A4, B4, C4 As Double
        Public D4, e4, f4, t, A5, C5, D5, E5, f5, s3, DB4, D1, B2, b3 As Double
    End Structure

    ' LiDB_GetType45 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE45
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, c, a, D2, D1, y, x, F, s, e, B As Double
    End Structure

    ' LiDB_GetType46 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE46
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, a, c, B, s1, s, n, F, d, r, PL, SP As Double
    End Structure

    ' LiDB_GetType48 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE48
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, a, c, B, s1, D4, s, n, F, d, r As Double
    End Structure

    ' LiDB_GetType49_0 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE49_0
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public A, B, C, t, a1 As Double
    End Structure

    ' LiDB_GetType49_1 (GlobalDbVar.Types44To49.vb)
    Public Structure TYPE49_1
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, s, c, D2, e, F, l, n, O, h As Double
    End Structure

    ' LiDB_GetType49_2 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE49_2
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public E1, a, BB, t, vFF, B, s, c, D2, e, F As Double
    End Structure

    ' LiDB_GetType51 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE51
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a1, c, B, s, a2, d, D1 As Double
    End Structure

    ' LiDB_GetType52 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE52
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a1, c, B, s, l, d, D1, D2 As Double
    End Structure

    ' LiDB_GetType53_19 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE53_19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, F, s, l, h, E1, a1, f1, H1, L2, D2, d21, n1 As Double
    End Structure

    ' LiDB_GetType53_29 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE53_29
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, F, d, D2, D1, f_s, s, h, a, z, B, g, n, Ages As Double
    End Structure

    ' LiDB_GetType54_19 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE54_19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' Rmin and Rmax are two independent fields. Nothing in this Structure keeps Rmin at or
        ''' below Rmax, and both read 0 in a record the reader never filled. Any ordering rule has
        ''' to be enforced where the record is filled or used.
        ''' </summary>
        Public s, l, Rmin, Rmax As Double
    End Structure

    ' LiDB_GetType54_29 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE54_29
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Sx, l, Rmin, Rmax As Double
    End Structure

    ' LiDB_GetType54_39 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE54_39
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public s, l As Double
    End Structure

    ' LiDB_GetType55 (GlobalDbVar.Types49To55.vb)
    Public Structure TYPE55
        ''' <summary>
        ''' TYPE55 holds only the four header strings, with no numeric fields. Its reader can supply
        ''' only catalog identification, and the matching generator has no values from this record
        ''' to draw with.
        ''' </summary>
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
    End Structure

    ' LiDB_GetType56 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE56
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public d, c, B, s As Double
    End Structure

    ' LiDB_GetType56_91 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE56_91
        ''' <summary>
        ''' TYPE56_91 carries only the header strings, like TYPE55. It is still a separate type, so
        ''' a TYPE55 value cannot be assigned to it.
        ''' </summary>
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
    End Structure

    ' LiDB_GetType57_11 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE57_11
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE57_11 and TYPE57_12 have identical fields in the same order but are distinct types.
        ''' Assigning one to the other does not compile. Code shared between them needs an overload
        ''' for each type or a field-by-field copy.
        ''' </summary>
        Public OD, e, B, t, a As Double
    End Structure

    ' LiDB_GetType57_12 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE57_12
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public OD, e, B, t, a As Double
    End Structure

    ' LiDB_GetType58_12 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE58_12
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Emin, Emax, Dxs, a, t As Double
    End Structure

    ' LiDB_GetType58_3456 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE58_3456
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' This record has the same layout as TYPE58_12, and the same rule applies: the two types
        ''' cannot be assigned to each other. Emin/Emax is a pair that nothing here keeps in order.
        ''' </summary>
        Public Emin, Emax, Dxs, a, t As Double
    End Structure

    ' LiDB_GetType60 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE60
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public g, e, x, c, d, F As Double
    End Structure

    ' LiDB_GetType61 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE61
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public D1, k, F, L1, a, x, e, c, g As Double
    End Structure

    ' LiDB_GetType62 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE62
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, x As Double
    End Structure

    ' LiDB_GetType63 (GlobalDbVar.Types56To63.vb)
    Public Structure TYPE63
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public M, G, S, H, Gew As Double
    End Structure

    ' LiDB_GetType64 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE64
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B As Double
    End Structure

    ' LiDB_GetType65 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE65
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, D2 As Double
    End Structure

    ' LiDB_GetType70 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE70
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public D, DA, A, B, C, H, Gla, Glb As Double
        ''' <summary>
        ''' Variante and Gln are Integer, while the other values in this record are Double. Both
        ''' read 0 until set, so a 0 read from an unfilled record looks the same as a real catalog
        ''' 0.
        ''' </summary>
        Public Variante, Gln As Integer
    End Structure

    ' LiDB_GetType71 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE71
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a, a1, b1, F, t, U, L1, n, ANZ As Double
    End Structure

    ' LiDB_GetType72 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE72
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE72 repeats TYPE64's two fields a and B exactly. Values still cannot pass between the
        ''' two types without copying each field.
        ''' </summary>
        Public a, B As Double
    End Structure

    ' LiDB_GetType73 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE73
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, e, k, D1, g, h, F, c As Double
    End Structure

    ' LiDB_GetType74 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE74
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, e As Double
    End Structure

    ' LiDB_GetType75 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE75
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, e, c, s As Double
    End Structure

    ' LiDB_GetType760 (GlobalDbVar.Types64To76.vb)
    Public Structure TYPE760
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, bmin, tmax, s, a1, a2, k1, k2, k3, k4, k5 As Double
    End Structure

    ' LiDB_GetType761 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE761
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' E_x and e are separate fields, and so are bmin/bmax and Lmin/Lmax. Each pair is two
        ''' unrelated Doubles as far as this declaration goes, and a range check between them has to
        ''' happen where the record is filled or used.
        ''' </summary>
        Public c, bmin, bmax, x, tmax, Lmin, Lmax, e, E_x, s, a, k1, k2, k3, k4, k5 As Double
    End Structure

    ' LiDB_GetType77 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE77
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, B, c, r, R1, t As Double
        ''' <summary>
        ''' LG_intern is an Integer in a record of Doubles. Implicit assignment from a Double
        ''' follows the same Option Strict rules as count in TYPE16_15.
        ''' </summary>
        Public LG_intern As Integer
    End Structure

    ' LiDB_GetType78 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE78
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, e, v, m, c, Ri, d, h, s, O, U, j, g, F, w, x As Double
        ''' <summary>
        ''' B_x is a field of its own, separate from B. The compiler ignores only case, not
        ''' underscores or suffixes, so B_x and B never refer to the same field.
        ''' </summary>
        Public B_x As Double
    End Structure

    ' LiDB_GetType79_11 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE79_11
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Lmax, x, a, h, H1, U, e As Double
    End Structure

    ' LiDB_GetType79_15 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE79_15
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Lmax, e, B, PH, PB, PD, T3PH, T3PB, T3PD As Double
        ''' <summary>
        ''' Pt here is a String, but in TYPE19 Pt is a Double. Code moved from one generator to the
        ''' other that uses rec.Pt can change meaning or stop compiling, depending on Option Strict.
        ''' </summary>
        Public Pt As String
    End Structure

    ' LiDB_GetType79_19 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE79_19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Lmax, e As Double
    End Structure

    ' LiDB_GetType79_34_39 (GlobalDbVar.FirebirdDb.vb)
    Public Structure TYPE79_34_39
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, U, w, s, B, e, r, c, v, t, P, Q As Double
    End Structure

    ' LiDB_GetType79_37 (GlobalDbVar.Types76To79.vb)
    Public Structure TYPE79_37
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' The records holding Lmax and e, this one and TYPE79_11, TYPE79_15 and TYPE79_19, share
        ''' no common type. A helper that needs only Lmax and e must be overloaded for each record
        ''' or given the two Doubles directly.
        ''' </summary>
        Public Lmax, e, a, B, s As Double
    End Structure

End Module
