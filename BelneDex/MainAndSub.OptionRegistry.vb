' Saves and loads scheduling options and a numbered list of string pairs in the per-user Visual
' Basic registry area through SaveSetting and GetSetting, and looks up linked values from lesson
' records. subSetOptReg writes the option globals to the section "OPTION" & gstrOptReg.
' subGetOptReg reads that section back and then copies every value into the plain "OPTION"
' section. subGetOptOFF turns most options off in memory only, and sJIDLoad and sJIDSave keep the
' pair list under its own section with a count key. intLLgetin and intCCgetin read either JUGYO or
' Sentaku depending on hOPT, and InitDayAndHour grows the day and hour arrays.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing

Partial Module MainAndSub

    '↓Setting関連追加 2014/05/03
    Public Sub sJIDLoad()
        Dim i As Integer
        Dim stri As String
        ' GetSetting returns a string that is implicitly converted to Integer here, so a stored
        ' value that is not numeric throws at this line; the default "0" leaves the loop below
        ' empty.
        gintAtoBMAX = GetSetting("belneDexT", "OPTJID", "AtoBMAX", "0")
        ' Array.Length counts every element of the two-dimensional array, so all rows are cleared,
        ' including ones past the new count left over from a previous load.
        Array.Clear(gstrAtoB, 0, gstrAtoB.Length)
        ' Rows run from 1, so row 0 stays empty, and gstrAtoB must have at least gintAtoBMAX + 1
        ' rows and three columns or the indexing throws.
        For i = 1 To gintAtoBMAX
            stri = CStr(i)
            ' Column 1 holds the "strA" value and column 2 the "strB" value, with the row number
            ' as the key suffix; for row 3 the keys are "strA3" and "strB3".
            gstrAtoB(i, 1) = GetSetting("belneDexT", "OPTJID", "strA" & stri, "")
            gstrAtoB(i, 2) = GetSetting("belneDexT", "OPTJID", "strB" & stri, "")
        Next i
    End Sub

    Public Sub sJIDSave()
        Dim i As Integer
        Dim stri As String
        ' The count is written first and bounds later loads, so keys numbered above it remain in
        ' the registry but sJIDLoad never reads them.
        SaveSetting("belneDexT", "OPTJID", "AtoBMAX", gintAtoBMAX)
        For i = 1 To gintAtoBMAX
            stri = CStr(i)
            ' A Nothing entry writes nothing, so any value already stored under that key stays and
            ' is read back on the next load.
            If Not gstrAtoB(i, 1) Is Nothing Then
                SaveSetting("belneDexT", "OPTJID", "strA" & stri, gstrAtoB(i, 1))
            End If
            If Not gstrAtoB(i, 2) Is Nothing Then
                SaveSetting("belneDexT", "OPTJID", "strB" & stri, gstrAtoB(i, 2))
            End If
        Next i
    End Sub

    ''↓Setting関連追加 2014/05/14
    '↓Mod・Smaskオプション追加 2014/06/30

    '教科データから連結教科を返却
    Public Function intLLgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer,
                                ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
        ' Returns the intL value of a lesson record, or 0 when the index is out of range or no
        ' record matches; knum is accepted but not read.
        Dim i As Integer
        Dim intL As Integer = 0

        ' hOPT is an Object compared late-bound; below 30 the value comes from JUGYO, otherwise
        ' from the Sentaku records.
        If hOPT < 30 Then
            '修正作業から
            If JJ <= gintJyugyo And JJ > 0 Then
                ' Only element 0 of JUGYO(JJ).CRLT is consulted on this path, and Jnum, CRLflg and
                ' iCRLNo play no part.
                intL = JUGYO(JJ).CRLT(0).intL
            End If
        Else
            'リレーション＆集中画面から

            '授業コマ
            If JJ <= gintSJyugyo And JJ > 0 Then
                ' Records are scanned from 1 and the first one that matches wins because of Exit
                ' For.
                For i = 1 To Sentaku(JJ).intCRLTMAX
                    ' jFlg is turned into a string and the character at 1-based position Jnum must
                    ' be "○"; with jFlg "×○" and Jnum 2 the record qualifies, and with Jnum 1 it
                    ' is skipped.
                    If Mid(New String(Sentaku(JJ).CRLT(i).jFlg), Jnum, 1) = "○" Then
                        ' CRLflg picks the field compared with iCRLNo: 1 compares intC, 2 intR, 4
                        ' intT; any other value, including 3, matches nothing and the result stays
                        ' 0. For example CRLflg 1, iCRLNo 5 and a qualifying record with intC 5
                        ' return that record's intL.
                        Select Case CRLflg
                            Case 1
                                If Sentaku(JJ).CRLT(i).intC = iCRLNo Then
                                    intL = Sentaku(JJ).CRLT(i).intL
                                    Exit For
                                End If
                            Case 2
                                If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
                                    intL = Sentaku(JJ).CRLT(i).intL
                                    Exit For
                                End If
                            Case 4
                                If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
                                    intL = Sentaku(JJ).CRLT(i).intL
                                    Exit For
                                End If
                        End Select
                    End If
                Next i
            End If
        End If
        ' 0 doubles as the not-found result, so callers cannot tell it apart from a stored intL of
        ' 0.
        intLLgetin = intL
    End Function

    '教科データから連結クラスを返却
    Public Function intCCgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer,
                                ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
        ' Mirrors intLLgetin but returns intC, with 0 for an out-of-range index or no match; knum
        ' is not read.
        Dim i As Integer
        Dim intC As Integer = 0

        ' Below 30 the value is element 0 of JUGYO(JJ).CRLT, otherwise the Sentaku records are
        ' searched.
        If hOPT < 30 Then
            '修正作業から
            If JJ <= gintJyugyo And JJ > 0 Then
                intC = JUGYO(JJ).CRLT(0).intC
            End If
        Else
            'リレーション＆集中画面から

            '授業コマ
            If JJ <= gintSJyugyo And JJ > 0 Then
                For i = 1 To Sentaku(JJ).intCRLTMAX
                    If Mid(New String(Sentaku(JJ).CRLT(i).jFlg), Jnum, 1) = "○" Then
                        ' Here 2 compares intR, 3 intL and 4 intT; CRLflg 1 matches nothing,
                        ' because the returned field intC would be the one compared.
                        Select Case CRLflg
                            Case 2
                                If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
                                    intC = Sentaku(JJ).CRLT(i).intC
                                    Exit For
                                End If
                            Case 3
                                If Sentaku(JJ).CRLT(i).intL = iCRLNo Then
                                    intC = Sentaku(JJ).CRLT(i).intC
                                    Exit For
                                End If
                            Case 4
                                If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
                                    intC = Sentaku(JJ).CRLT(i).intC
                                    Exit For
                                End If
                        End Select
                    End If
                Next i
            End If
        End If
        ' As in intLLgetin, the first qualifying record decides and 0 means nothing was found.
        intCCgetin = intC
    End Function

    'オプション画面で設定したものをレジストリに書き込む
    Public Sub subSetOptReg()
        ' Every key goes to the section named "OPTION" plus gstrOptReg, so the same keys can hold
        ' separate option sets side by side.
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "ABC", gintABC)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "NOTNDM", gintNoTndm)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)

        '↓マスタ対応 2014/03/10
        gintMASK.Initialize()
        ' The mask is stored as the string fstriNMComp builds, and subGetOptReg turns it back into
        ' gintMASK with fstriNMExpand.
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTMASK", fstriNMComp(gintMASK))
        '↑マスタ対応 2014/03/10
        '↓マスタ関連追加 2014/05/07
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK)
        '↑マスタ関連追加 2014/05/07

        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "SMASK", gintSMASK)
        '↑Mod・Smaskオプション追加 2014/06/30
        '↓予定表フォーマット追加 2014/12/06
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG)
        ' SetteiName is not written here, although subGetOptReg and subGetOptOFF read it.
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI)
        '↑予定表フォーマット追加 2014/12/06
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OSIDASIR", gintOSIDASIRoom)

        '↓パターン対応 2014/06/07
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        '↑パターン対応 2014/06/07

        '↓乱数対応 2014/09/01
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        '↑乱数対応 2014/09/01

        '↓10万通り改善 2015/05/07
        SaveSetting("belneDexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
        '↑10万通り改善 2015/05/07

    End Sub

    'オプション画面で設定したものをレジストリからとる（オプション指定無し版)
    Public Sub subGetOptReg()
        ' Each default is the variable's current value, so a missing key leaves that option
        ' unchanged instead of resetting it; the string result is implicitly converted back to
        ' Integer.
        gintSIKO = GetSetting("belneDexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        gintONAJI = GetSetting("belneDexT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI)
        gintONAJIJS = GetSetting("belneDexT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)
        gintONAJIJSEN = GetSetting("belneDexT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)
        gintABC = GetSetting("belneDexT", "OPTION" & gstrOptReg, "ABC", gintABC)
        gintNoTndm = GetSetting("belneDexT", "OPTION" & gstrOptReg, "NOTNDM", gintNoTndm)

        gintOPTMAX = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
        gintOPTREN = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
        gintOPTRENBRK = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
        gintOPT1JKN = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
        gintOPT1JKI = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
        gintOPTGOZEN = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
        gintTCLSRen = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)
        gintOPTYOKO = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)

        '↓マスタ対応 2014/03/10
        gintMASK = fstriNMExpand(GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTMASK", "0"))
        '↑マスタ対応 2014/03/10
        '↓マスタ関連追加 2014/05/07
        gintTeachMASK = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK)
        '↑マスタ関連追加 2014/05/07

        '↓Mod・Smaskオプション追加 2014/06/30
        gintSMASK = GetSetting("belneDexT", "OPTION" & gstrOptReg, "SMASK", gintSMASK)
        '↑Mod・Smaskオプション追加 2014/06/30
        '↓予定表フォーマット追加 2014/12/06
        gintOBIFLG = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG)
        ' The mask read above uses the fixed default "0" instead of the current value, so a
        ' missing OPTMASK key resets the mask.
        gintNIDOBI = GetSetting("belneDexT", "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI)
        '↑予定表フォーマット追加 2014/12/06
        gintOSIDASI = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        ' The name read after this has default "", so a set stored without SetteiName shows no
        ' name.
        gintOSIDASIRoom = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OSIDASIR", gintOSIDASIRoom)
        '↓パターン対応 2014/06/07
        gintTEIAN = GetSetting("belneDexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        '↑パターン対応 2014/06/07

        '↓乱数対応 2014/09/01
        gintOPTCHO = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        '↑乱数対応 2014/09/01

        '↓10万通り改善 2015/05/07
        gintTryLIMIT = GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
        '↑10万通り改善 2015/05/07

        '↓オプション設定 2015/08/04
        gstrOptionSettei = GetSetting("belneDexT", "OPTION" & gstrOptReg, "SetteiName", "")
        '↑オプション設定 2015/08/04

        'Optionで選んだの画面にもセット
        SaveSetting("belneDexT", "OPTION", "SIKO", gintSIKO)
        ' The copies go to the plain "OPTION" section after all reads are done, so that section
        ' always mirrors the set just loaded.
        SaveSetting("belneDexT", "OPTION", "ONAJI", gintONAJI)
        SaveSetting("belneDexT", "OPTION", "ONAJIJS", gintONAJIJS)
        SaveSetting("belneDexT", "OPTION", "ONAJIJSEN", gintONAJIJSEN)
        SaveSetting("belneDexT", "OPTION", "ABC", gintABC)
        SaveSetting("belneDexT", "OPTION", "NOTNDM", gintNoTndm)

        SaveSetting("belneDexT", "OPTION", "OPTMAX", gintOPTMAX)
        SaveSetting("belneDexT", "OPTION", "OPTREN", gintOPTREN)
        SaveSetting("belneDexT", "OPTION", "OPTRENBRK", gintOPTRENBRK)
        SaveSetting("belneDexT", "OPTION", "OPT1JKN", gintOPT1JKN)
        SaveSetting("belneDexT", "OPTION", "OPT1JKI", gintOPT1JKI)
        SaveSetting("belneDexT", "OPTION", "OPTGOZEN", gintOPTGOZEN)
        SaveSetting("belneDexT", "OPTION", "OPTTCLSREN", gintTCLSRen)
        SaveSetting("belneDexT", "OPTION", "OPTYOKO", gintOPTYOKO)
        '↓マスタ対応 2014/03/10
        SaveSetting("belneDexT", "OPTION", "OPTMASK", fstriNMComp(gintMASK))
        '↑マスタ対応 2014/03/10
        '↓マスタ関連追加 2014/05/07
        SaveSetting("belneDexT", "OPTION", "OPTMASKT", gintTeachMASK)
        '↑マスタ関連追加 2014/05/07
        '↓Mod・Smaskオプション追加 2014/06/30
        SaveSetting("belneDexT", "OPTION", "SMASK", gintSMASK)
        '↑Mod・Smaskオプション追加 2014/06/30
        '↓予定表フォーマット追加 2014/12/06
        SaveSetting("belneDexT", "OPTION", "OBIFLG", gintOBIFLG)
        SaveSetting("belneDexT", "OPTION", "NIDOBI", gintNIDOBI)
        '↑予定表フォーマット追加 2014/12/06
        SaveSetting("belneDexT", "OPTION", "OSIDASI", gintOSIDASI)
        SaveSetting("belneDexT", "OPTION", "OSIDASIR", gintOSIDASIRoom)
        '↓パターン対応 2014/06/07
        SaveSetting("belneDexT", "OPTION", "TEIAN", gintTEIAN)
        '↑パターン対応 2014/06/07
        '↓乱数対応 2014/09/01
        SaveSetting("belneDexT", "OPTION", "OPTCHOU", gintOPTCHO)
        '↑乱数対応 2014/09/01
        '↓10万通り改善 2015/05/07
        SaveSetting("belneDexT", "OPTION", "OPTTRYLIMIT", gintTryLIMIT)
        '↑10万通り改善 2015/05/07

    End Sub

    Public Sub subGetOptOFF()
        ' SIKO, OSIDASI, OSIDASIR, TEIAN, OPTCHOU and OPTTRYLIMIT are reloaded from the selected
        ' section, while the rest are cleared; nothing is written back to the registry.
        gintSIKO = CInt(GetSetting("belneDexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO))

        ' These options are simply zeroed, so their earlier values are lost once this runs.
        gintONAJI = 0
        gintONAJIJS = 0
        gintONAJIJSEN = 0
        gintABC = 0
        gintNoTndm = 0

        ' Negating the absolute value forces the option to zero or below but keeps its size: 5
        ' becomes -5, and -5 stays -5.
        gintOPTMAX = -Math.Abs(gintOPTMAX)
        gintOPTREN = -Math.Abs(gintOPTREN)
        gintOPTRENBRK = 0

        gintOPT1JKN = -Math.Abs(gintOPT1JKN)
        gintOPT1JKI = -Math.Abs(gintOPT1JKI)
        gintOPTGOZEN = 0

        gintTCLSRen = 0
        gintOPTYOKO = 0
        '↓2016/09/03
        gintMASK = fstriNMExpand("0")
        ' The mask goes through fstriNMExpand with "0", the same value subGetOptReg falls back to
        ' when no mask is stored.
        gintTeachMASK = 0
        gintSMASK = 0

        ' gintOBIFLG keeps its size the same way as the values above, while gintNIDOBI is zeroed.
        gintOBIFLG = -Math.Abs(gintOBIFLG)
        gintNIDOBI = 0


        ' CInt converts explicitly, and a stored value that is not numeric throws here.
        gintOSIDASI = CInt(GetSetting("belneDexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI))
        gintOSIDASIRoom = CInt(GetSetting("belneDexT", "OPTION" & gstrOptReg, "OSIDASIR", gintOSIDASIRoom))
        gintTEIAN = CInt(GetSetting("belneDexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN))

        gintOPTCHO = CInt(GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO))
        gintTryLIMIT = CInt(GetSetting("belneDexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT))

        ' When no name is stored, the fallback "全解除" becomes the displayed set name.
        gstrOptionSettei = GetSetting("belneDexT", "OPTION" & gstrOptReg, "SetteiName", "全解除")

    End Sub

    '1>2,Day>Hour
    '計画と時間を初期化する
    Public Function InitDayAndHour() As Boolean
        ' gintobiNum is rebuilt only when either dimension passes 16, using the larger one for
        ' both bounds; gintDay 20 and gintHour 10 give gintobiNum(20, 21).
        If gintDay > 16 OrElse gintHour > 16 Then
            If gintDay > gintHour Then
                ' ReDim without Preserve drops every value gintobiNum held, so it must be refilled
                ' after this call.
                ReDim gintobiNum(gintDay, gintDay + 1)
            Else
                ReDim gintobiNum(gintHour, gintHour + 1)
            End If
        End If
        If gintDay > 14 Then
            ' Preserve keeps existing entries; with gintDay 20 the three day arrays get upper
            ' bound 20, that is 21 elements.
            ReDim Preserve gstrDay(gintDay)
            ReDim Preserve gstrPrintDATE(gintDay)
            ReDim Preserve gstrCSVDATE(gintDay)
        End If
        ' The hour labels grow past 16 hours, while the day arrays above already grow past 14
        ' days.
        If gintHour > 16 Then
            ReDim Preserve gstrHour(gintHour)
        End If

        TENAOSI.TenaARI.Initialize()
        gintMASK.Initialize()
    End Function

End Module
