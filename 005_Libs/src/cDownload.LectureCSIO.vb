Imports System.Data.OleDb

Partial Public Class cDownload
    Implements System.IDisposable


#Region " Gestion de la mémoire "

    ''' <summary>
    ''' Splits the message into typed records in lstTrans, in message order. Positions are 1-based,
    ''' as Mid uses them.
    ''' </summary>
    Sub New(ByVal strCSIO As String)
        ' Current 1-based read position in the message. It only moves forward, and it is narrowed
        ' with CInt where a Mid length or the search offset needs an Integer.
        Dim intPos As Long
        ' Holds the four characters at the current position, which are compared with the record
        ' codes below. Near the end of the message it may hold fewer than four characters.
        Dim strCtrl As String
        ' Mid counts from 1 and throws for a start of 0, so the scan must begin at 1.
        intPos = 1

        '---------------------------------------------------
        'Effacement des caractère superflus
        '---------------------------------------------------
        If Mid(strCSIO, intPos, 2) = vbCrLf Then
            ' A leading line break is skipped so the first code is read from its first character.
            intPos = intPos + 2
        End If
        ' These checks run one after another, so a lone CR, a lone LF, or a CRLF followed by one
        ' more CR or LF is also skipped. Past the end of the message Mid returns an empty string,
        ' and no check matches.
        If Mid(strCSIO, intPos, 1) = vbCr Then
            intPos = intPos + 1
        End If
        ' Example: a message starting with CR, LF, LF moves the start to 3 through the CRLF check,
        ' then to 4 here, so all three characters are skipped.
        If Mid(strCSIO, intPos, 1) = vbLf Then
            intPos = intPos + 1
        End If

        '--------------------------------------------------
        'Lecture du code type de l'ID
        '--------------------------------------------------
        Do While intPos < Len(strCSIO)
            ' The loop ends once the position reaches the last character, so a single character
            ' left at the end is never read as a code. Near the end Mid returns fewer than four
            ' characters, and those match no case.
            strCtrl = Mid(strCSIO, intPos, 4)
            ' A code with no matching case adds nothing. An unknown type is stepped over by its own
            ' length, written after its code; anything else (a blank line) up to the next line break.
            Select Case strCtrl
                Case "6ACH"
                    ' Each record is cut from its code position, with the length written as three
                    ' digits right after the four-character code. For "5BIS120..." at position 1,
                    ' the record is characters 1 to 120. If those three characters are not
                    ' numeric, CInt throws and parsing stops.
                    Me.lstTrans.Add(New ld_6ACH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                ' Every case below follows the 6ACH pattern with its own record class, named ld_
                ' plus the code. Adding a record type means adding a case here and a class of that
                ' name that is built from the record string.
                Case "9ACH"
                    ' If the length digits ask for more than is left, Mid returns only the
                    ' remaining characters, so the record class receives a shorter string.
                    Me.lstTrans.Add(New ld_9ACH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5AMI"
                    Me.lstTrans.Add(New ld_5AMI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5AOI"
                    Me.lstTrans.Add(New ld_5AOI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9AOI"
                    Me.lstTrans.Add(New ld_9AOI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5ATF"
                    Me.lstTrans.Add(New ld_5ATF(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5ATT"
                    Me.lstTrans.Add(New ld_5ATT(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6AUT"
                    Me.lstTrans.Add(New ld_6AUT(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5BIS"
                    Me.lstTrans.Add(New ld_5BIS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9BIS"
                    Me.lstTrans.Add(New ld_9BIS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5BNG"
                    Me.lstTrans.Add(New ld_5BNG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5BPI"
                    Me.lstTrans.Add(New ld_5BPI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9BPI"
                    Me.lstTrans.Add(New ld_9BPI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CAF"
                    Me.lstTrans.Add(New ld_6CAF(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CDI"
                    Me.lstTrans.Add(New ld_6CDI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5CHG"
                    Me.lstTrans.Add(New ld_5CHG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CIE"
                    Me.lstTrans.Add(New ld_6CIE(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5CNR"
                    Me.lstTrans.Add(New ld_5CNR(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6COC"
                    Me.lstTrans.Add(New ld_6COC(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9COC"
                    Me.lstTrans.Add(New ld_9COC(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5COD"
                    Me.lstTrans.Add(New ld_5COD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6COI"
                    Me.lstTrans.Add(New ld_6COI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6COM"
                    Me.lstTrans.Add(New ld_6COM(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CPL"
                    Me.lstTrans.Add(New ld_6CPL(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CVH"
                    Me.lstTrans.Add(New ld_6CVH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CVL"
                    Me.lstTrans.Add(New ld_6CVL(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CVP"
                    Me.lstTrans.Add(New ld_6CVP(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6CVS"
                    Me.lstTrans.Add(New ld_6CVS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9CVS"
                    Me.lstTrans.Add(New ld_9CVS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5DSP"
                    Me.lstTrans.Add(New ld_5DSP(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5EFT"
                    Me.lstTrans.Add(New ld_5EFT(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5FOR"
                    Me.lstTrans.Add(New ld_5FOR(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6HRU"
                    Me.lstTrans.Add(New ld_6HRU(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9HRU"
                    Me.lstTrans.Add(New ld_9HRU(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5ICG"
                    Me.lstTrans.Add(New ld_5ICG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "2IDA"
                    Me.lstTrans.Add(New ld_2IDA(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6IIG"
                    Me.lstTrans.Add(New ld_6IIG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6IPI"
                    Me.lstTrans.Add(New ld_6IPI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5VELVOVO"
                    Me.lstTrans.Add(New ld_5VELVOVO(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6IVC"
                    Me.lstTrans.Add(New ld_6IVC(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5IVI"
                    Me.lstTrans.Add(New ld_5IVI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5LAG"
                    Me.lstTrans.Add(New ld_5LAG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5LHG"
                    Me.lstTrans.Add(New ld_5LHG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9LHG"
                    Me.lstTrans.Add(New ld_9LHG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6MEM"
                    Me.lstTrans.Add(New ld_6MEM(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                ' Only this case yields the class that the sender check expects at Item(0). That
                ' check reads Item(0) after every record, so the first record decides the sender
                ' test for the whole message.
                Case "1MHG"
                    Me.lstTrans.Add(New ld_1MHG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5MOH"
                    Me.lstTrans.Add(New ld_5MOH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6MRG"
                    Me.lstTrans.Add(New ld_6MRG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "3MTG"
                    Me.lstTrans.Add(New ld_3MTG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5NAG"
                    Me.lstTrans.Add(New ld_5NAG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6NTL"
                    Me.lstTrans.Add(New ld_6NTL(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6ODI"
                    Me.lstTrans.Add(New ld_6ODI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5OIC"
                    Me.lstTrans.Add(New ld_5OIC(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6OLD"
                    Me.lstTrans.Add(New ld_6OLD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PAD"
                    Me.lstTrans.Add(New ld_5PAD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6PAH"
                    Me.lstTrans.Add(New ld_6PAH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9PAH"
                    Me.lstTrans.Add(New ld_9PAH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PAS"
                    Me.lstTrans.Add(New ld_5PAS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PAY"
                    Me.lstTrans.Add(New ld_5PAY(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PDS"
                    Me.lstTrans.Add(New ld_5PDS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PIG"
                    Me.lstTrans.Add(New ld_5PIG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PPH"
                    Me.lstTrans.Add(New ld_5PPH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6PPI"
                    Me.lstTrans.Add(New ld_6PPI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6PPS"
                    Me.lstTrans.Add(New ld_6PPS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PSU"
                    Me.lstTrans.Add(New ld_5PSU(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PTL"
                    Me.lstTrans.Add(New ld_5PTL(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5PTS"
                    Me.lstTrans.Add(New ld_5PTS(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6RAA"
                    Me.lstTrans.Add(New ld_6RAA(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6RAG"
                    Me.lstTrans.Add(New ld_6RAG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "4RAH"
                    Me.lstTrans.Add(New ld_4RAH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6RAP"
                    Me.lstTrans.Add(New ld_6RAP(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6REP"
                    Me.lstTrans.Add(New ld_6REP(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5RMK"
                    Me.lstTrans.Add(New ld_5RMK(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6SAC"
                    Me.lstTrans.Add(New ld_6SAC(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6SAD"
                    Me.lstTrans.Add(New ld_6SAD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9SAD"
                    Me.lstTrans.Add(New ld_9SAD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "7SAD"
                    Me.lstTrans.Add(New ld_7SAD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6SAH"
                    Me.lstTrans.Add(New ld_6SAH(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6SAP"
                    Me.lstTrans.Add(New ld_6SAP(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6SAV"
                    Me.lstTrans.Add(New ld_6SAV(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "9SAV"
                    Me.lstTrans.Add(New ld_9SAV(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "7SAV"
                    Me.lstTrans.Add(New ld_7SAV(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5SLC"
                    Me.lstTrans.Add(New ld_5SLC(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5SNG"
                    Me.lstTrans.Add(New ld_5SNG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5TBL"
                    Me.lstTrans.Add(New ld_5TBL(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "2TCG"
                    Me.lstTrans.Add(New ld_2TCG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "2TRG"
                    Me.lstTrans.Add(New ld_2TRG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6TRL"
                    Me.lstTrans.Add(New ld_6TRL(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5UMB"
                    Me.lstTrans.Add(New ld_5UMB(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "5UMD"
                    Me.lstTrans.Add(New ld_5UMD(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6UMP"
                    Me.lstTrans.Add(New ld_6UMP(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6UVG"
                    Me.lstTrans.Add(New ld_6UVG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6WAI"
                    Me.lstTrans.Add(New ld_6WAI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6WOI"
                    Me.lstTrans.Add(New ld_6WOI(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case "6WSG"
                    Me.lstTrans.Add(New ld_6WSG(Mid(strCSIO, intPos, CInt(Mid(strCSIO, intPos + 4, 3)))))
                Case Else
                    ' IsNumeric is tested before CInt, so unreadable length digits fall through to
                    ' the line-break search instead of throwing. A length of 0 or less would leave
                    ' the position where it is and loop forever, so it also takes the search path.
                    If IsNumeric(Mid(strCSIO, intPos + 4, 3)) AndAlso CInt(Mid(strCSIO, intPos + 4, 3)) > 0 Then
                        ' Example: an unknown code at 121 with length digits 050 moves the scan to
                        ' 171. No line break is skipped after it, because Continue Do bypasses
                        ' that step.
                        intPos = intPos + CInt(Mid(strCSIO, intPos + 4, 3))
                    Else
                        ' IndexOfAny counts from 0, so the search starts at intPos - 1, which is
                        ' the current character itself. A break found at 0-based index intFin sits
                        ' at 1-based intFin + 1, and intFin + 2 is the character after it.
                        ' Example: a CR at index 50 moves the scan to 52.
                        Dim intFin As Integer = strCSIO.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf}, CInt(intPos) - 1)
                        ' With no later CR or LF the rest of the message cannot be placed, so
                        ' parsing ends and the records read so far stay in lstTrans.
                        If intFin < 0 Then Exit Do
                        ' For a CRLF only the CR is passed here. The LF then stands at the code
                        ' position, matches no case, and is passed on the next pass by the same
                        ' search. A blank line therefore costs one pass per break character, and
                        ' each search moves at least one character.
                        intPos = intFin + 2
                    End If
                    ' Skipping the rest of the loop body is needed because no record was added.
                    ' The sender check would otherwise read Item(0) of a possibly empty list, and
                    ' the last item's length would move the position by a record that was already
                    ' consumed.
                    Continue Do
            End Select
            'Check si GNS
            If CType(Me.lstTrans.Item(0), ld_1MHG).MSADD.Value.Trim.ToUpper = "IBM418UCCA" Then
                ' The sender check casts Item(0) to ld_1MHG, so the first record must be the 1MHG
                ' header or the cast fails. For that sender, four spaces after a record mark
                ' padding. The position then moves 240 characters (8 * 30) from the start of this
                ' record, not from its end. A record at 1 sends parsing to 241, whatever its
                ' length.
                If Mid(strCSIO, CInt(intPos + Me.lstTrans.Item(Me.lstTrans.Count - 1).ElementLen), 4) = "    " Then
                    ' Reached only when four spaces follow the record. Past the message end Mid
                    ' returns fewer than four characters, never four spaces, so a final record
                    ' always takes the normal step.
                    intPos = intPos + 8 * 30
                Else
                    ' In every other case the next record starts right after this one, at 121 for
                    ' a 120-character record at 1.
                    intPos = CLng(intPos + Me.lstTrans.Item(Me.lstTrans.Count - 1).ElementLen)
                End If
            Else
                ' For any other sender the step is the ElementLen of the record just added, which
                ' is the last list item, the same as the else branch for the padded sender.
                intPos = CLng(intPos + Me.lstTrans.Item(Me.lstTrans.Count - 1).ElementLen)
            End If


            ' Only one line break is skipped after a record, in CRLF, CR or LF form. A blank line
            ' leaves break characters at the next code position, and they match no case.
            If Mid(strCSIO, intPos, 2) = vbCrLf Then
                intPos = intPos + 2
            End If
            ' Example: after a CRLF, a second CR and then an LF are consumed here and below. Text
            ' with two CRLFs before the next code is therefore skipped whole, four characters in
            ' one pass.
            If Mid(strCSIO, intPos, 1) = vbCr Then
                intPos = intPos + 1
            End If
            If Mid(strCSIO, intPos, 1) = vbLf Then
                intPos = intPos + 1
            End If

            ' The whole message text is searched, not the current record. When any of these codes
            ' appears anywhere, the name fields of every record are flagged, one record per pass
            ' of the loop.
            If strCSIO.Contains("IBM514CGI010") Or strCSIO.Contains("IBM514CGI008") Or strCSIO.Contains("IBM519ECMU01") Then
                'Si message CGI , inverser les NOMS
                For Each vChamp As ChampDownload In Me.lstTrans.Item(Me.lstTrans.Count - 1).Champs
                    ' Only fields of type NM are flagged for reversal. Other field types are left
                    ' as they are.
                    If TypeOf vChamp Is NM Then CType(vChamp, NM).NomInverser = True
                Next
            End If
        Loop

    End Sub


#End Region


#Region " Declaration des constantes et variables "
    ''' <summary>
    ''' Filled by the constructor. Item(0) is the header record that the sender check reads.
    ''' </summary>
    Public lstTrans As New List(Of LigneDownload)
    ''' <summary>
    ''' Set when the object is built, because field initializers run before the constructor body.
    ''' </summary>
    Private m_DateReception As Date = Now
    Private m_Warning As New List(Of String)


#End Region

End Class
