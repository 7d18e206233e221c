' Loads the saved CSV-output, print, user and HTML settings from the registry through GetSetting
' into module-wide globals. It then points the shared print dialog at a printer and applies the
' stored paper source, orientation and paper size. Keys sit under the application name belneDexT,
' and the CSV and print section names are suffixed by gstrCSVReg and gstrPrtReg, so those two must
' be set before subGetReg runs to pick the wanted profile. Each five-entry flag array is handed to
' sDBLCheck right after it is filled. The printer part runs only when a printer is installed and a
' printer name can be settled, and the final paper-size check runs only for a nonzero isPrintSet.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin
	
    '===============================================================================
    '   CLASS   : subGetReg    レジストリからデータを取得する
    '   GEROUP  : 
    '   MATHOD  : 
    '-------------------------------------------------------------------------------
    '   NAME    : 
    '   PARAM   :  in    : isPrintSet : 全部初期設定するならtrue
    '           :  out   : 
    '           :  inout : 
    '   RETURN  :  
    '-------------------------------------------------------------------------------
    '   Date      2010/04/26
    '===============================================================================
    Public Sub subGetReg(ByVal isPrintSet As Integer)

        ' Everything sits in one Try whose Catch discards the exception. A non-numeric stored
        ' value (CShort of "abc") or one beyond Short range raises, and the routine stops there,
        ' so later globals and the printer setup keep whatever values they had before the call.
        Try

            '/// 既定のプリンタの名前を取得する
            Dim PrintDoc As System.Drawing.Printing.PrinterSettings = mdi2020.Instance.CmnDialogPrint.PrinterSettings

            'インストールされている全てのプリンタ名を取得する

            Dim installedPrinters As System.Drawing.Printing.PrinterSettings.StringCollection = System.Drawing.Printing.PrinterSettings.InstalledPrinters

            ' GBolPrinterSet reflects only whether any printer is installed, e.g. three printers
            ' give True and none gives False; it is set before any read that could fail.
            GBolPrinterSet = (installedPrinters.Count > 0)

            Dim yb As String

            ' The CSV section is "CSVOUT" plus gstrCSVReg, so each value of gstrCSVReg selects a
            ' separate saved profile; a missing key yields the fourth argument as its default.
            gstrCSVSettei = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SetteiName", "")

            ' Each CSV flag array (TC, CC, RC, LC) gets the same slot defaults 4, 1, 2, 4, 3 for
            ' slots 0 to 4, and is passed to sDBLCheck only after all five slots are loaded.
            gintTCflg(0) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg0", "4"))
            gintTCflg(1) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg1", "1"))
            gintTCflg(2) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg2", "2"))
            gintTCflg(3) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg3", "4"))
            gintTCflg(4) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg4", "3"))
            sDBLCheck(gintTCflg)

            gintCCflg(0) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg0", "4"))
            gintCCflg(1) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg1", "1"))
            gintCCflg(2) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg2", "2"))
            gintCCflg(3) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg3", "4"))
            gintCCflg(4) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg4", "3"))
            sDBLCheck(gintCCflg)

            gintRCflg(0) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg0", "4"))
            gintRCflg(1) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg1", "1"))
            gintRCflg(2) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg2", "2"))
            gintRCflg(3) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg3", "4"))
            gintRCflg(4) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg4", "3"))
            sDBLCheck(gintRCflg)

            gintLCflg(0) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg0", "4"))
            gintLCflg(1) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg1", "1"))
            gintLCflg(2) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg2", "2"))
            gintLCflg(3) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg3", "4"))
            gintLCflg(4) = CShort(GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg4", "3"))
            sDBLCheck(gintLCflg)

            ' GetSetting returns strings that Option Strict Off converts implicitly into the
            ' target globals; a stored value that cannot convert raises and ends the routine
            ' through the Catch.
            gintCSVRYAKU = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Ryaku", "0")
            gintCSVSenflg = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Senflg", "0")
            gintCSVSenClsflg = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SenClsflg", "0")
            gintCSVSenUchiflg = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SenUchiflg", "0")
            gintCSVSenMeiflg = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SenMeiflg", "0")
            gintCSVTateFlg = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Tateflg", "0")
            gintCSVALLFLG = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CSVALL", "0")
            ' A stored Letters of 0 or below, for example "0" or "-2", becomes 3, the same as when
            ' the key is absent.
            gintCLetters = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Letters", "3")
            If gintCLetters <= 0 Then
                gintCLetters = 3
            End If
            gintCSVKome = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CSVKOME", "0")

            ' The default for FMOJIS is a single space character, not an empty string.
            gstrFileMoji = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "FMOJIS", " ")
            gintFileMoji = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "FMOJIFLG", "1")

            gintCSVDATE = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE", "0")
            ' Only indices 1 to 14 of gstrCSVDATE are filled, from keys DATE01 to DATE14; index 0
            ' is untouched, and the read order has no effect because each slot is independent.
            gstrCSVDATE(1) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE01", "")
            gstrCSVDATE(2) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE02", "")
            gstrCSVDATE(3) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE03", "")
            gstrCSVDATE(4) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE04", "")
            gstrCSVDATE(5) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE05", "")
            gstrCSVDATE(6) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE06", "")
            gstrCSVDATE(7) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE07", "")
            gstrCSVDATE(8) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE08", "")
            gstrCSVDATE(9) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE09", "")
            gstrCSVDATE(10) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE10", "")
            gstrCSVDATE(11) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE11", "")
            gstrCSVDATE(12) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE12", "")
            gstrCSVDATE(14) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE14", "")
            gstrCSVDATE(13) = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE13", "")

            ' The in-memory value serves as the default, so a value set earlier survives when no
            ' CSVBANGO key exists; only zero is first replaced. Example: gintCSVBANGO = 7 and no
            ' key gives 7; 0 and no key gives 5.
            If gintCSVBANGO = 0 Then gintCSVBANGO = 5
            gintCSVBANGO = GetSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CSVBANGO", CStr(gintCSVBANGO))


            ' Print settings live in section "Print" plus gstrPrtReg, separate from the CSV
            ' section, so shared key names such as Ryaku, Senflg, Letters and DATEnn hold
            ' independent values in each.
            gstrPrintSettei = GetSetting("belneDexT", "Print" & gstrPrtReg, "SetteiName", "")

            ' Same default rule as CSVBANGO, with 4 substituted for zero.
            If gintPrnBANGO = 0 Then gintPrnBANGO = 4
            gintPrnBANGO = GetSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))

            ' LastFile comes from the fixed USER section, independent of both profile suffixes.
            gstrLastFile = GetSetting("belneDexT", "USER", "LastFile", "")

            gstrRFontName = GetSetting("belneDexT", "Print" & gstrPrtReg, "FontName", "ＭＳ Ｐゴシック")
            gintRFontSize = GetSetting("belneDexT", "Print" & gstrPrtReg, "FontSize", "10")
            ' A stored font size of 0 or less falls back to 10.
            If gintRFontSize <= 0 Then gintRFontSize = 10
            ' The Boolean False default becomes the string "False", since GetSetting takes a
            ' string default and Option Strict Off converts it.
            gstrRFontBold = GetSetting("belneDexT", "Print" & gstrPrtReg, "FontBold", False)
            gstrRFontItalic = GetSetting("belneDexT", "Print" & gstrPrtReg, "FontItalic", False)
            gstrRFontStrike = GetSetting("belneDexT", "Print" & gstrPrtReg, "FontStrike", False)
            gstrRFontLine = GetSetting("belneDexT", "Print" & gstrPrtReg, "FontLine", False)

            ' Default offsets are 10 for YOffset and 15 for XOffset.
            gintRPriterTateyo = GetSetting("belneDexT", "Print" & gstrPrtReg, "YOffset", "10")
            gintRPriterYokoyo = GetSetting("belneDexT", "Print" & gstrPrtReg, "XOffset", "15")


            ' Print flag arrays use the same slot defaults 4, 1, 2, 4, 3 as the CSV arrays and are
            ' likewise passed to sDBLCheck once filled.
            gintTPflg(0) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg0", "4"))
            gintTPflg(1) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg1", "1"))
            gintTPflg(2) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg2", "2"))
            gintTPflg(3) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg3", "4"))
            gintTPflg(4) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg4", "3"))
            sDBLCheck(gintTPflg)

            gintCPflg(0) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg0", "4"))
            gintCPflg(1) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg1", "1"))
            gintCPflg(2) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg2", "2"))
            gintCPflg(3) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg3", "4"))
            gintCPflg(4) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg4", "3"))
            sDBLCheck(gintCPflg)

            gintRPflg(0) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg0", "4"))
            gintRPflg(1) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg1", "1"))
            gintRPflg(2) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg2", "2"))
            gintRPflg(3) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg3", "4"))
            gintRPflg(4) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg4", "3"))
            sDBLCheck(gintRPflg)

            gintLPflg(0) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg0", "4"))
            gintLPflg(1) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg1", "1"))
            gintLPflg(2) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg2", "2"))
            gintLPflg(3) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg3", "4"))
            gintLPflg(4) = CShort(GetSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg4", "3"))
            sDBLCheck(gintLPflg)

            gintprnRYAKU = GetSetting("belneDexT", "Print" & gstrPrtReg, "Ryaku", "0")
            gintprnRYAKUM = GetSetting("belneDexT", "Print" & gstrPrtReg, "RyakuM", "0")
            gintSenflg = GetSetting("belneDexT", "Print" & gstrPrtReg, "Senflg", "0")
            gintSenClsflg = GetSetting("belneDexT", "Print" & gstrPrtReg, "SenClsflg", "0")
            gintSenMeiflg = GetSetting("belneDexT", "Print" & gstrPrtReg, "SenMeiflg", "0")
            gintTateFlg = GetSetting("belneDexT", "Print" & gstrPrtReg, "Tateflg", "0")

            ' EView and DBLZoom default to 1, EViewZ to 0.
            gintPrintEView = GetSetting("belneDexT", "Print" & gstrPrtReg, "EView", "1")
            gintPrintEViewZoom = GetSetting("belneDexT", "Print" & gstrPrtReg, "EViewZ", "0")
            gDblPrintVZoom = GetSetting("belneDexT", "Print" & gstrPrtReg, "DBLZoom", "1")

            gintPRNALLFLG = GetSetting("belneDexT", "Print" & gstrPrtReg, "PrnALL", "0")
            gintPRNStarFLG = GetSetting("belneDexT", "Print" & gstrPrtReg, "PRNStar", "0")
            gintPageSizeFlg = GetSetting("belneDexT", "Print" & gstrPrtReg, "Pagesizeflg", "0")
            gintPageSizeFlg2 = GetSetting("belneDexT", "Print" & gstrPrtReg, "Pagesizeflg2", "0")
            ' NumPerPage defaults to 1; the neighbouring page flags default to 0.
            gintPrintSNPP = GetSetting("belneDexT", "Print" & gstrPrtReg, "NumPerPage", "1")
            gintWidthSizeFlg = GetSetting("belneDexT", "Print" & gstrPrtReg, "Widthsizeflg", "0")

            gintCMTFlg = GetSetting("belneDexT", "Print" & gstrPrtReg, "CMTFlg", "0")
            gstrCMT = GetSetting("belneDexT", "Print" & gstrPrtReg, "CMTTEXT", "")
            gintKobetu = GetSetting("belneDexT", "Print" & gstrPrtReg, "KOBETU", "0")

            gintNNoPage = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPage", "0")
            gintNNoPageN = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPageN", "0")
            gintNNoPageP = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPageP", "0")
            gintNNoPageT = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPageT", "0")

            gintIttePrintFLG = GetSetting("belneDexT", "Print" & gstrPrtReg, "IttePrint", "0")
            ' Same floor as the CSV Letters: 0 or less becomes 3.
            gintLetters = GetSetting("belneDexT", "Print" & gstrPrtReg, "Letters", "3")
            If gintLetters <= 0 Then
                gintLetters = 3
            End If

            gintPrintKei = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKei", "0")
            ' gintPrintKeiMulti defaults to 1, the other three Kei keys to 0.
            gintPrintKeiMulti = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKeiMulti", "1")
            gintPrintKeiN = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKeiN", "0")
            gintPrintKeiL = GetSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKeiL", "0")


            ' HTML keys come from a fixed HTML section that ignores gstrPrtReg; defaults are "+0"
            ' and "index.html".
            gstrHTMLSize = GetSetting("belneDexT", "HTML", "Size", "+0")
            gstrHTMLHome = GetSetting("belneDexT", "HTML", "home", "index.html")


            gintPrintNaname = GetSetting("belneDexT", "Print" & gstrPrtReg, "Naname", "0")

            gintPrintDATE = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE", "0")

            ' Indices 1 to 14 of gstrPrintDATE are filled from DATE01 to DATE14 in the print
            ' section.
            gstrPrintDATE(1) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE01", "")
            gstrPrintDATE(2) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE02", "")
            gstrPrintDATE(3) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE03", "")
            gstrPrintDATE(4) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE04", "")
            gstrPrintDATE(5) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE05", "")
            gstrPrintDATE(6) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE06", "")
            gstrPrintDATE(7) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE07", "")
            gstrPrintDATE(8) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE08", "")
            gstrPrintDATE(9) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE09", "")
            gstrPrintDATE(10) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE10", "")
            gstrPrintDATE(11) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE11", "")
            gstrPrintDATE(12) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE12", "")
            gstrPrintDATE(13) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE13", "")
            gstrPrintDATE(14) = GetSetting("belneDexT", "Print" & gstrPrtReg, "DATE14", "")
            '/// インストールされているプリンタが無ければ終了する
            If (installedPrinters.Count <= 0) Then

                ' With no printer installed the routine ends here: all settings above are loaded,
                ' but printer name, paper size, orientation and paper source are neither read nor
                ' applied.
                Exit Sub
            End If

            Dim lSetName As Boolean = False
            ' lLastPrint records an installed name to fall back on when no device name is known.
            Dim lLastPrint As String = ""
            '簡易印刷以降は多分使わない

            If (gstrRDevName = "") Then
                ' Only an empty gstrRDevName is reloaded, so a name set earlier in the session is
                ' kept; the default is PrintDoc's printer name.
                gstrRDevName = GetSetting("belneDexT", "Print" & gstrPrtReg, "DevName", PrintDoc.PrinterName)
            End If

            '設定された名前のプリンタがあるか調べる
            '基本的にないときはgstrRDevName <- PrintDoc.PrinterName
            Dim printerName As String
            ' The loop stops at the first installed printer whose name equals gstrRDevName and
            ' selects it in the dialog. The second branch applies only while gstrRDevName is empty
            ' (VB treats Nothing as equal to ""), recording each non-empty name, so lLastPrint
            ' ends as the last one listed.
            For Each printerName In installedPrinters
                If printerName = gstrRDevName AndAlso printerName <> "" AndAlso gstrRDevName <> "" Then
                    mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrinterName = gstrRDevName
                    lSetName = True
                    Exit For
                ElseIf (gstrRDevName = Nothing OrElse gstrRDevName = "") AndAlso printerName <> "" Then
                    lLastPrint = printerName
                End If
            Next printerName

            ' Without a match the fallback printer is used. If gstrRDevName names a printer that
            ' is not installed, lLastPrint stays empty and the routine exits, leaving paper
            ' settings untouched: stored "X" with installed "A" and "B" exits here.
            If lSetName = False Then
                If lLastPrint <> Nothing AndAlso lLastPrint <> "" Then
                    mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrinterName = lLastPrint
                    gstrRDevName = lLastPrint
                Else
                    Exit Sub
                End If
            End If

            ' When the dialog's selected name agrees with PrintDoc's, gstrRDevName takes that
            ' exact string.
            If mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrinterName = PrintDoc.PrinterName Then
                gstrRDevName = PrintDoc.PrinterName
            End If

            ' Paper size defaults to PaperKind.A4's numeric value; a stored value of 0 or below is
            ' also forced to A4.
            gintRPaperSize = GetSetting("belneDexT", "Print" & gstrPrtReg, "PaperSize", CStr(CInt(System.Drawing.Printing.PaperKind.A4)))
            If gintRPaperSize <= 0 Then
                gintRPaperSize = System.Drawing.Printing.PaperKind.A4
            End If

            ' Orientation defaults to the printer's current landscape flag written as text, "True"
            ' or "False".
            gintROrientation = GetSetting("belneDexT", "Print" & gstrPrtReg, "Orientation", CStr(PrintDoc.DefaultPageSettings.Landscape))

            ' DevModeDS stores a paper source RawKind; the default is the RawKind of the printer's
            ' current source.
            gintRPaperBin = GetSetting("belneDexT", "Print" & gstrPrtReg, "DevModeDS", CStr(PrintDoc.DefaultPageSettings.PaperSource.RawKind))

            ' Runs only after the fallback to lLastPrint, and replaces gstrRDevName with the
            ' stored DevName, or PrintDoc's printer name when the key is absent.
            If lSetName = False Then
                gstrRDevName = GetSetting("belneDexT", "Print" & gstrPrtReg, "DevName", PrintDoc.PrinterName)
            End If

            yb = VB.UCase(gstrRDevName)

            Dim iPaperSource As System.Drawing.Printing.PaperSource

            Dim lPaperSource As Boolean = False
            Dim lenetPaperSource As System.Drawing.Printing.PaperSource = Nothing
            ' Looks through the dialog document's sources for one whose RawKind equals
            ' gintRPaperBin and applies it on a match. Non-matching sources overwrite
            ' lenetPaperSource, so without a match it ends as the last source listed.
            For Each iPaperSource In mdi2020.Instance.CmnDialogPrint.Document.PrinterSettings.PaperSources
                If iPaperSource.RawKind = gintRPaperBin Then
                    lPaperSource = True
                    mdi2020.Instance.CmnDialogPrint.Document.DefaultPageSettings.PaperSource = iPaperSource
                    Exit For
                Else
                    lenetPaperSource = iPaperSource
                End If
            Next iPaperSource
            ' With no matching RawKind the last listed source is applied; with no sources at all
            ' the document keeps its current source.
            If lPaperSource = False Then
                If lenetPaperSource IsNot Nothing Then
                    mdi2020.Instance.CmnDialogPrint.Document.DefaultPageSettings.PaperSource = lenetPaperSource
                End If
            End If

            ' gintROrientation converts implicitly to the Boolean Landscape property, so a stored
            ' "True" selects landscape.
            mdi2020.Instance.CmnDialogPrint.Document.DefaultPageSettings.Landscape = gintROrientation

            ' The document's current PaperSize object gets its RawKind replaced by the stored size
            ' and is assigned back to the page settings.
            Dim lPaperSize As System.Drawing.Printing.PaperSize = mdi2020.Instance.CmnDialogPrint.Document.DefaultPageSettings.PaperSize
            lPaperSize.RawKind = gintRPaperSize
            mdi2020.Instance.CmnDialogPrint.Document.DefaultPageSettings.PaperSize = lPaperSize


            ' A nonzero isPrintSet also checks that gintRPaperSize is among the sizes PrintDoc
            ' lists.
            If isPrintSet <> 0 Then

                Dim myPageSize As System.Drawing.Printing.PaperSize = Nothing
                If Not PrintDoc.PaperSizes Is Nothing Then
                    ' Each non-matching size resets myPageSize to Nothing, so after the loop it is
                    ' set only when some size's Kind equals gintRPaperSize.
                    For Each iPageSize As System.Drawing.Printing.PaperSize In PrintDoc.PaperSizes
                        If iPageSize.Kind = gintRPaperSize Then
                            myPageSize = iPageSize
                            Exit For
                        Else
                            myPageSize = Nothing
                        End If
                    Next

                    'ページサイズ不検出対策
                    If myPageSize Is Nothing Then
                        ' With no listed size matching, gintRPaperSize takes the Kind of
                        ' PrintDoc's default paper size; the document's page settings, already
                        ' assigned above, are not changed again.
                        If PrintDoc.DefaultPageSettings.PaperSize IsNot Nothing Then
                            gintRPaperSize = PrintDoc.DefaultPageSettings.PaperSize.Kind
                        Else
                            If gintRPaperSize = Drawing.Printing.PaperKind.Custom Then
                                gintRPaperSize = Drawing.Printing.PaperKind.Custom
                            End If
                        End If
                    End If
                End If
            End If
        Catch xx As Exception

        End Try

    End Sub


End Module
