Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

''' <summary>
''' Reads the link rules stored as Xrecords in the DSXLTOOL3EXP dictionary, evaluates each rule
''' against the active drawing and writes the result into a named cell of an Excel workbook.
''' </summary>
Public Module SecPropLinkSupp

    Private Structure WrkData
        Public ExpRul As String     ' Codice Regola di estrazione
        Public XlsFil As String     ' Documento Excel da aprire
        Public XlsCel As String     ' Cella da aggiornare
        Public FacOpt As Integer    ' Opzione Sul Fattore Di Conversione
        Public FacVal As Single     ' Valore Del Fattore Di Conversione
    End Structure

    ' Informazioni estratte dagli Xrecord
    Private ObjKey As String                ' Chiave
    Private ObjTyp As String                ' Tipo 
    Private ObjPrp As String                ' Proprietà
    Private TmpRul As String                ' Regola
    ' Nome del dizionario
    Private Const DicNam As String = "DSXLTOOL3EXP"
    Private TmpRec As WrkData = Nothing
    Private WrkCol As New List(Of WrkData)

    ''' <summary>
    ''' Rule syntax is TYPE(PARAM).PROP, e.g. "BLOCK(DOOR).COUNT" gives type BLOCK, parameter DOOR
    ''' and property COUNT. The property follows the last dot, so a parameter may hold dots. A dot
    ''' is required.
    ''' </summary>
    Public Function EvalExpression(ByVal SrcExp As String) As Object

        Dim TmpRsp As String
        Dim TmpStr As String
        Dim TmpTyp As String
        Dim TmpPrp As String
        Dim ParIni As Integer
        Dim ParFin As Integer

        EvalExpression = Nothing

        TmpRsp = SrcExp
        TmpTyp = TmpRsp.Substring(0, TmpRsp.LastIndexOf("."c))
        TmpPrp = TmpRsp.Substring(TmpRsp.LastIndexOf("."c) + 1)

        TmpStr = ""

        ' Verifica la presenza del parametro
        If InStr(TmpTyp, "(") <> 0 Then
            ' Gestione del parametro
            ParIni = InStr(TmpTyp, "(")
            ParFin = InStr(TmpTyp, ")")
            ' The parameter is the text between the first "(" and the first ")", so a ")" must
            ' follow the "(".
            TmpStr = Mid(TmpTyp, ParIni + 1, ParFin - (ParIni + 1))
            TmpTyp = SupExtStrings.Left(TmpTyp, ParIni - 1, "")
        End If

        ' Returns Nothing when no object matches, because SelectAll then reports a status other
        ' than OK.
        Select Case TmpTyp
            Case "BLOCK"
                Dim StrTab As New List(Of TypedValue)
                StrTab.Add(New TypedValue(DxfCode.Start, "INSERT"))
                StrTab.Add(New TypedValue(DxfCode.BlockName, TmpStr))
                ' Imposta il Filtro di selezione
                Dim AcSlcFlt As New SelectionFilter(StrTab.ToArray)
                ' Filtra gli oggetti
                Dim AcSlcRsp As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(AcSlcFlt)
                ' The count is an Integer, so later it takes the integer branch and the conversion
                ' factor is never applied to it.
                If AcSlcRsp.Status = PromptStatus.OK Then
                    ' Verifica i risultati
                    EvalExpression = AcSlcRsp.Value.GetObjectIds.Length
                End If
            Case "LAYER"
                Dim StrTab As New List(Of TypedValue)
                StrTab.Add(New TypedValue(DxfCode.LayerName, TmpStr))
                ' Imposta il Filtro di selezione
                Dim AcSlcFlt As New SelectionFilter(StrTab.ToArray)
                ' Filtra gli oggetti
                Dim AcSlcRsp As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(AcSlcFlt)
                ' Sums the named property, read by late binding, over every object on the layer.
                ' Objects where the read or the conversion to Double throws are skipped. The
                ' Double result receives the conversion factor.
                If AcSlcRsp.Status = PromptStatus.OK Then
                    ' Variabili Lavoro
                    Dim TmpVal As Double = 0.0
                    Dim AcCurDat As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                        Using AcTrs As Transaction = AcCurDat.TransactionManager.StartTransaction()
                            For Each AcObjId As ObjectId In AcSlcRsp.Value.GetObjectIds
                                Dim AcEntTtt As Entity = AcTrs.GetObject(AcObjId, OpenMode.ForRead)
                                Try
                                    Dim TmpNum As Double = CallByName(AcEntTtt, TmpPrp, CallType.Get)
                                    TmpVal += TmpNum
                                Catch ex As System.Exception
                                End Try
                            Next
                        End Using
                    EvalExpression = TmpVal
                End If
            Case "SYSVAR"
                ' Here the property part is the system variable name, e.g. "SYSVAR.LUNITS". Only
                ' Single or Double results receive the conversion factor.
                EvalExpression = Bricscad.ApplicationServices.Application.GetSystemVariable(TmpPrp)
            ' Any type word other than BLOCK, LAYER or SYSVAR lands here, and only the parameter
            ' and property are used: the parameter is matched against xdata element 1 under
            ' DSAC_SRCKEY.
            Case Else
                ' Caso di attributo XDATA
                Dim StrTab As New List(Of TypedValue)
                StrTab.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSAC_SRCKEY"))
                ' Imposta il Filtro di selezione
                Dim AcSlcFlt As New SelectionFilter(StrTab.ToArray)
                ' Filtra gli oggetti
                Dim AcSlcRsp As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(AcSlcFlt)
                If AcSlcRsp.Status = PromptStatus.OK Then
                    ' Variabili per Xdata
                    Dim AcXTps() As Short = Nothing
                    Dim AcXDat() As Object = Nothing
                    Using AcTrs As Transaction = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    For Each AcObjId As ObjectId In AcSlcRsp.Value.GetObjectIds
                        Dim AcEnt As Entity = AcTrs.GetObject(AcObjId, OpenMode.ForRead)
                        ' Verifica la coerenza con la chiave
                        If SupExtEntity.XdataGet(AcEnt, "DSAC_SRCKEY", AcXTps, AcXDat) Then
                            ' The loop does not stop on a match, so when several objects carry the
                            ' same key the last one found wins.
                            If AcXDat(1) = TmpStr Then
                                ' Legge le proprietà dell'oggetto che origina i dati
                                Dim AcArr As Dictionary(Of String, String) = SupExtEntity.Properties(AcEnt)
                                ' Values come from a String dictionary, so they take the string
                                ' branch and the conversion factor is not applied. A property name
                                ' not listed leaves the result unchanged.
                                Select Case TmpPrp
                                    Case "AREA"
                                        EvalExpression = AcArr.Item("Area")
                                    Case "LENGTH"
                                        EvalExpression = AcArr.Item("Length2D")
                                    Case "MEASUREMENT"
                                        EvalExpression = AcArr.Item("Measurement")
                                    Case "PERIMETER"
                                        EvalExpression = AcArr.Item("Perimeter")
                                    Case "TEXTSTRING"
                                        EvalExpression = AcArr.Item("TextString")
                                End Select
                            End If
                        End If
                    Next
                    End Using
                End If
        End Select

    End Function

    Public Sub UpdateAll()

        ' Codici xRecord
        ' 300 Codice Regola di estrazione
        ' 301 Documento Excel da aprire
        ' 302 Cella da aggiornare
        ' 303 Opzione Sul Fattore Di Conversione
        ' 304 Valore Del Fattore Di Conversione

        ' Svuota il Workset Dati
        WrkCol.Clear()
        ' Riversa Xrecord su Workset Dati
        Dim AcCurDat As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using AcTrs As Transaction = AcCurDat.TransactionManager.StartTransaction()
                ' Open the Dictionary
                Using AcNOD As DBDictionary = AcTrs.GetObject(AcCurDat.NamedObjectsDictionaryId, OpenMode.ForRead)
                    If AcNOD.Contains(DicNam) = True Then
                        Using AcDic As DBDictionary = AcTrs.GetObject(AcNOD.GetAt(DicNam), OpenMode.ForRead)
                            For Each AcDicEty As DBDictionaryEntry In AcDic
                                ' Open the Xrecord
                                Using AcXrc As Xrecord = AcTrs.GetObject(AcDic.GetAt(AcDicEty.Key), OpenMode.ForRead, False)
                                    ' Caricamento dei dati recuperati
                                    ' Enumerate data in Xrecord
                                    Dim AcBffRsl As ResultBuffer = AcXrc.Data
                                    For Each AcTypVal As TypedValue In AcBffRsl
                                        ' Assign value information to variables
                                        Dim AcTypTvl As Short = AcTypVal.TypeCode
                                        Dim AcValTvl As Object = AcTypVal.Value
                                        ' Modalità di recupero dei dati dagli xrecord
                                        Select Case AcTypTvl
                                            Case 300
                                                TmpRec.ExpRul = CStr(AcValTvl)     ' Codice Regola di estrazione
                                            Case 301
                                                TmpRec.XlsFil = CStr(AcValTvl)     ' Documento Excel da aprire
                                            Case 302
                                                TmpRec.XlsCel = CStr(AcValTvl)     ' Cella da aggiornare
                                            Case 303
                                                TmpRec.FacOpt = CInt(AcValTvl)       ' Opzione Sul Fattore Di Conversione
                                            Case 304
                                                TmpRec.FacVal = CSng(AcValTvl)      ' Valore Del Fattore Di Conversione
                                        End Select
                                    Next
                                    ' Riversa il record sulla Tabella
                                    WrkCol.Add(TmpRec)
                                End Using
                            Next
                        End Using
                    End If
                End Using
            End Using

        ' Verifica del contenuto di WrkCol
        If WrkCol.Count > 0 Then

            ' ---------------------------------------------------------------
            '   APERTURA AUTOMAZIONE
            ' ---------------------------------------------------------------
            ' Imposta l'interfaccia verso Excel
            Dim ObjExa As Object = Nothing
            Dim VarCon As Object

            ' Attaches to a running Excel if there is one. Otherwise it starts a new visible
            ' instance. The update loop sits in Finally, so it runs after either path.
            Try
                ObjExa = GetObject(, "Excel.Application")
            Catch ex As System.Exception
                ObjExa = CreateObject("Excel.Application")
                ObjExa.Application.Visible = True
            Finally
                ' ---------------------------------------------------------------
                '   AGGIORNAMENTO DELLE PROPRIETA'
                ' ---------------------------------------------------------------

                For Each TmpRec In WrkCol
                    Dim IndWrk As Integer
                    Dim EleTmp As String
                    Dim EleStr As String = ""
                    Dim EleNum As Integer
                    ' Determina il valore espresso dalla Regola
                    VarCon = EvalExpression(TmpRec.ExpRul)
                    ' ---------------------------------------------------------------
                    '   AGGIORNAMENTO DEL FATTORE DI CONVERSIONE SE IL VALORE E' NUMERICO
                    ' ---------------------------------------------------------------
                    ' Con valori numerici gestisce il fattore di conversione
                    Select Case VarType(VarCon)

                        Case vbSingle, vbDouble
                            ' FacOpt 1 adds, 2 subtracts, 3 multiplies and 4 divides by FacVal.
                            ' Any other value leaves the number unchanged. Example: an area of
                            ' 2500000 with option 4 and factor 1000000 gives 2.5, formatted as
                            ' "2.500000000000000".
                            Select Case TmpRec.FacOpt
                                Case 1
                                    VarCon = VarCon + TmpRec.FacVal
                                Case 2
                                    VarCon = VarCon - TmpRec.FacVal
                                Case 3
                                    VarCon = VarCon * TmpRec.FacVal
                                Case 4
                                    VarCon = VarCon / TmpRec.FacVal
                            End Select
                            EleStr = Format(VarCon, "0.000000000000000")

                        Case vbInteger, vbLong, VariantType.Short
                            ' Conversione intera
                            EleStr = Format(VarCon, "0")

                        Case vbString
                            ' Conversione stringa
                            EleStr = VarCon

                    End Select
                    ' ---------------------------------------------------------------
                    '   APERTURA DEL DOCUMENTO
                    ' ---------------------------------------------------------------
                    EleNum = -1
                    ' VarCon is reused here to hold the Workbooks collection, since its value has
                    ' already been formatted into EleStr.
                    VarCon = ObjExa.Workbooks
                    For IndWrk = 1 To VarCon.Count
                        EleTmp = VarCon(IndWrk).FullName
                        ' The stored path must match the workbook FullName, ignoring case, or a
                        ' further copy is opened.
                        If (EleTmp.ToUpper = TmpRec.XlsFil.ToUpper) Then
                            EleNum = IndWrk
                        End If
                    Next
                    ' Verifica la riuscita della ricerca
                    If EleNum = -1 Then
                        ObjExa.Workbooks.Open(TmpRec.XlsFil)
                    Else
                        ' Richiede l'evidenziazione della Workbooks trovata
                        ObjExa.Workbooks(EleNum).Activate
                    End If
                    ' Individua la cella da aggiornare
                    ObjExa.Names(TmpRec.XlsCel).RefersToRange.Select
                    ' Aggiornamento del foglio Excel
                    ObjExa.ActiveCell.Value = EleStr
                Next

            End Try

            ' Chiude Automazione OLE
            ObjExa = Nothing

        End If

    End Sub

End Module
