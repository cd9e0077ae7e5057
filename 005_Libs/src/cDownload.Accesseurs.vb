' Gives typed access to the parsed lines held in lstTrans, each of which is identified by the
' GroupDesignator of its Entete. The single-group getters scan lstTrans once and keep the first
' match in a Static local, which VB keeps per instance. The plural getters build a typed list on
' their first call and keep it the same way. The SuiteDE and index getters scan again on every
' call. Cached results are frozen at first use, so lstTrans should be fully loaded before any
' caching getter runs. The class also collects warnings, writes the lines back out through
' GetCSIOValues and applies a shared casing rule to text.
Partial Public Class cDownload
    Implements IDisposable


    ''' <summary>
    ''' Concatenates each line's GetCSIOValues output in lstTrans order with no separator, so any
    ''' line break must come from the lines themselves; an empty lstTrans yields String.Empty.
    ''' </summary>
    Public Function GetDataCSIO() As String
        Dim Retour As String = String.Empty

        For Each oLigne As LigneDownload In lstTrans
            Retour += oLigne.GetCSIOValues
        Next

        Return Retour
    End Function

    Property eRowIndex() As Integer
        Get
            Return m_eRowIndex
        End Get
        Set(value As Integer)
            m_eRowIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Statut du chargement
    ''' </summary>
    Property DownloadStatut() As eDownloadStatus
        Get
            Return m_DownloadStatut
        End Get
        Set(value As eDownloadStatus)
            m_DownloadStatut = value
        End Set
    End Property

    ''' <summary>
    ''' primaryKey du Download
    ''' </summary>
    Property PkDownload() As Integer
        Get
            Return m_PkDownload
        End Get
        Set(value As Integer)
            m_PkDownload = value
        End Set
    End Property

    ''' <summary>
    ''' Date de réception
    ''' </summary>
    Property DateReception() As DateTime
        Get
            Return m_DateReception
        End Get
        Set(value As DateTime)
            m_DateReception = value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment appends the value to m_Warning rather than replacing it, so duplicates are
    ''' kept. The property has no getter; read the warnings back through GetWarnings.
    ''' </summary>
    Public WriteOnly Property AjoutWarning As String
        Set(value As String)
            m_Warning.Add(value)
        End Set
    End Property

    ''' <summary>
    ''' Joins the stored warnings with CRLF between them and none after the last, so warnings A and
    ''' B give A, CRLF, B. With no warnings it returns String.Empty rather than joining an empty
    ''' array.
    ''' </summary>
    Public ReadOnly Property GetWarnings As String
        Get
            If m_Warning.Count > 0 Then
                Return Join(m_Warning.ToArray, vbCrLf)
            End If

            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' FormatCase is Shared and reads m_CaseText without an instance, so that field is shared:
    ''' setting CaseText on one cDownload changes the casing every instance uses.
    ''' </summary>
    Public Property CaseText() As eCaseText
        Get
            Return m_CaseText
        End Get
        Set(value As eCaseText)
            m_CaseText = value
        End Set
    End Property

    ''' <summary>
    ''' Applies the shared casing mode. Any m_CaseText value other than Upper, Lower or Normal falls
    ''' through and returns val untouched. Under those three modes, a Nothing val throws on the
    ''' first string call.
    ''' </summary>
    Public Shared Function FormatCase(val As String) As String
        Select Case m_CaseText
            Case eCaseText.Upper
                Return val.ToUpper
            Case eCaseText.Lower
                Return val.ToLower
            Case eCaseText.Normal
                ' Normal mode lowercases everything, capitalises the first letter of each
                ' space-separated word, then does the same for each hyphen-separated part. For
                ' example, "jean-PIERRE du pont" becomes "Jean-pierre Du Pont" after the space
                ' pass and "Jean-Pierre Du Pont" after the hyphen pass. Empty pieces from doubled
                ' separators stay empty, because Mid of an empty string is empty.
                Dim lVal() As String = Split(val.ToLower, " ")
                For i As Integer = 0 To lVal.Length - 1
                    lVal(i) = Mid(lVal(i), 1, 1).ToUpper + Mid(lVal(i), 2)
                Next
                Dim ltmp() As String = Split(Join(lVal, " "), "-")
                For i As Integer = 0 To ltmp.Length - 1
                    ltmp(i) = Mid(ltmp(i), 1, 1).ToUpper + Mid(ltmp(i), 2)
                Next
                Return Join(ltmp, "-")
        End Select

        Return val
    End Function

    Public Function Get_5BIS() As ld_5BIS
        ' The Static local lasts as long as this instance, so the first 5BIS line found is
        ' returned on every later call even if lstTrans changes. If none is found it stays
        ' Nothing, and the list is scanned again on the next call.
        Static o5BIS As ld_5BIS = Nothing
        If o5BIS Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5BIS" Then
                    ' The LigneDownload is converted to ld_5BIS on assignment, so a line carrying
                    ' this designator must actually be an ld_5BIS or the conversion throws.
                    o5BIS = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5BIS
    End Function
    ''' <summary>
    ''' Uses the same once-found caching as Get_5BIS, for the first 9BIS line, with the same
    ''' conversion rule on assignment.
    ''' </summary>
    Public Function Get_9BIS() As ld_9BIS
        Static o9BIS As ld_9BIS = Nothing
        If o9BIS Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "9BIS" Then
                    o9BIS = oLigne
                    Exit For
                End If
            Next
        End If

        Return o9BIS
    End Function
    ''' <summary>
    ''' Caches the first 5BPI line; Get_5BPI_Index below answers the position question without any
    ''' cache.
    ''' </summary>
    Public Function Get_5BPI() As ld_5BPI
        Static o5BPI As ld_5BPI = Nothing
        If o5BPI Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5BPI" Then
                    o5BPI = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5BPI
    End Function

    ''' <summary>
    ''' Returns the position of the first 5BPI line in lstTrans, or -1 through the function-name
    ''' default when there is none. It is not cached, so it always reflects the current list.
    ''' </summary>
    Public Function Get_5BPI_Index() As Integer
        Get_5BPI_Index = -1

        For i As Integer = 0 To lstTrans.Count - 1
            If lstTrans(i).Entete.GroupDesignator = "5BPI" Then
                Return i
            End If
        Next
    End Function
    ''' <summary>
    ''' Caches the first 5EFT line per instance. A miss is not cached, so a later call can still
    ''' find a line added since.
    ''' </summary>
    Public Function Get_5EFT() As ld_5EFT
        Static o5EFT As ld_5EFT = Nothing
        If o5EFT Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5EFT" Then
                    o5EFT = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5EFT
    End Function
    ''' <summary>
    ''' Caches the first 5VELVOVO line. Later lines with the same designator are never returned.
    ''' </summary>
    Public Function Get_5VELVOVO() As ld_5VELVOVO
        Static o5VELVOVO As ld_5VELVOVO = Nothing
        If o5VELVOVO Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5VELVOVO" Then
                    o5VELVOVO = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5VELVOVO
    End Function
    ''' <summary>
    ''' Caches the first 6MEM line per instance, following the Get_5BIS pattern.
    ''' </summary>
    Public Function Get_6MEM() As ld_6MEM
        Static o6MEM As ld_6MEM = Nothing
        If o6MEM Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "6MEM" Then
                    o6MEM = oLigne
                    Exit For
                End If
            Next
        End If

        Return o6MEM
    End Function
    ''' <summary>
    ''' Caches the first 1MHG line per instance, following the Get_5BIS pattern.
    ''' </summary>
    Public Function Get_1MHG() As ld_1MHG
        Static o1MHG As ld_1MHG = Nothing
        If o1MHG Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "1MHG" Then
                    o1MHG = oLigne
                    Exit For
                End If
            Next
        End If

        Return o1MHG
    End Function
    ''' <summary>
    ''' Caches the first 5OIC line per instance, following the Get_5BIS pattern.
    ''' </summary>
    Public Function Get_5OIC() As ld_5OIC
        Static o5OIC As ld_5OIC = Nothing
        If o5OIC Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5OIC" Then
                    o5OIC = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5OIC
    End Function
    ''' <summary>
    ''' Caches the first 5PAY line per instance, following the Get_5BIS pattern.
    ''' </summary>
    Public Function Get_5PAY() As ld_5PAY
        Static o5PAY As ld_5PAY = Nothing
        If o5PAY Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5PAY" Then
                    o5PAY = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5PAY
    End Function
    ''' <summary>
    ''' Caches the first 5PPH line per instance, following the Get_5BIS pattern.
    ''' </summary>
    Public Function Get_5PPH() As ld_5PPH
        Static o5PPH As ld_5PPH = Nothing
        If o5PPH Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5PPH" Then
                    o5PPH = oLigne
                    Exit For
                End If
            Next
        End If

        Return o5PPH
    End Function
    ''' <summary>
    ''' Caches the first 2TCG line per instance, following the Get_5BIS pattern.
    ''' </summary>
    Public Function Get_2TCG() As ld_2TCG
        Static o2TCG As ld_2TCG = Nothing
        If o2TCG Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "2TCG" Then
                    o2TCG = oLigne
                    Exit For
                End If
            Next
        End If

        Return o2TCG
    End Function
    ''' <summary>
    ''' Caches the first 2TRG line. Get_2TRG_Index scans afresh for its position.
    ''' </summary>
    Public Function Get_2TRG() As ld_2TRG
        Static o2TRG As ld_2TRG = Nothing
        If o2TRG Is Nothing Then
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "2TRG" Then
                    o2TRG = oLigne
                    Exit For
                End If
            Next
        End If

        Return o2TRG
    End Function

    Public Function Get_2TRG_Index() As Integer
        Get_2TRG_Index = -1

        For i As Integer = 0 To lstTrans.Count - 1
            If lstTrans(i).Entete.GroupDesignator = "2TRG" Then
                Return i
            End If
        Next
    End Function

    ''' <summary>
    ''' Not cached, since the result depends on SuiteDe. Returns the first 9ACH line whose
    ''' SousEntete.DataBloc equals SuiteDe, or Nothing if none does. Later lines with the same
    ''' DataBloc are never reached.
    ''' </summary>
    Public Function Get_9ACH_SuiteDE(SuiteDe As String) As ld_9ACH
        For Each oLigne As LigneDownload In lstTrans
            If oLigne.Entete.GroupDesignator = "9ACH" AndAlso oLigne.SousEntete.DataBloc = SuiteDe Then

                Return oLigne
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup as Get_9ACH_SuiteDE, matching 9AOI lines on SousEntete.DataBloc and returning
    ''' Nothing when none matches.
    ''' </summary>
    Public Function Get_9AOI_SuiteDE(SuiteDe As String) As ld_9AOI
        For Each oLigne As LigneDownload In lstTrans
            If oLigne.Entete.GroupDesignator = "9AOI" AndAlso oLigne.SousEntete.DataBloc = SuiteDe Then

                Return oLigne
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as Get_9ACH_SuiteDE, for 9LHG lines.
    ''' </summary>
    Public Function Get_9LHG_SuiteDE(SuiteDe As String) As ld_9LHG
        For Each oLigne As LigneDownload In lstTrans
            If oLigne.Entete.GroupDesignator = "9LHG" AndAlso oLigne.SousEntete.DataBloc = SuiteDe Then

                Return oLigne
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as Get_9ACH_SuiteDE, for 9SAD lines.
    ''' </summary>
    Public Function Get_9SAD_SuiteDE(SuiteDe As String) As ld_9SAD
        For Each oLigne As LigneDownload In lstTrans
            If oLigne.Entete.GroupDesignator = "9SAD" AndAlso oLigne.SousEntete.DataBloc = SuiteDe Then

                Return oLigne
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as Get_9ACH_SuiteDE, for 7SAD lines.
    ''' </summary>
    Public Function Get_7SAD_SuiteDE(SuiteDe As String) As ld_7SAD
        For Each oLigne As LigneDownload In lstTrans
            If oLigne.Entete.GroupDesignator = "7SAD" AndAlso oLigne.SousEntete.DataBloc = SuiteDe Then

                Return oLigne
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as Get_9ACH_SuiteDE, for 9SAV lines.
    ''' </summary>
    Public Function Get_9SAV_SuiteDE(SuiteDe As String) As ld_9SAV
        For Each oLigne As LigneDownload In lstTrans
            If oLigne.Entete.GroupDesignator = "9SAV" AndAlso oLigne.SousEntete.DataBloc = SuiteDe Then

                Return oLigne
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the list of all 6ACH lines, in lstTrans order, on the first call and keeps it per
    ''' instance. An empty list is cached too, so lines added afterwards are never picked up.
    ''' Callers get the cached list itself, so adding or removing items changes what later calls
    ''' return.
    ''' </summary>
    Public Function Get_6ACHs() As List(Of ld_6ACH)
        Static lst6ACH As List(Of ld_6ACH) = Nothing
        If lst6ACH Is Nothing Then
            lst6ACH = New List(Of ld_6ACH)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "6ACH" Then
                    lst6ACH.Add(oLigne)
                End If
            Next
        End If

        Return lst6ACH
    End Function
    ''' <summary>
    ''' Collects every 5AMI line once and returns the same list object on each later call.
    ''' </summary>
    Public Function Get_5AMIs() As List(Of ld_5AMI)
        Static lst5AMI As List(Of ld_5AMI) = Nothing
        If lst5AMI Is Nothing Then
            lst5AMI = New List(Of ld_5AMI)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5AMI" Then
                    lst5AMI.Add(oLigne)
                End If
            Next
        End If

        Return lst5AMI
    End Function
    ''' <summary>
    ''' Collects every 5AOI line once and returns the same list object on each later call.
    ''' </summary>
    Public Function Get_5AOIs() As List(Of ld_5AOI)
        Static lst5AOI As List(Of ld_5AOI) = Nothing
        If lst5AOI Is Nothing Then
            lst5AOI = New List(Of ld_5AOI)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5AOI" Then
                    lst5AOI.Add(oLigne)
                End If
            Next
        End If

        Return lst5AOI
    End Function

    ''' <summary>
    ''' The only list getter that can be refreshed. Passing ForceRefreshList as True replaces the
    ''' cached list with one rebuilt from the current lstTrans. Lists handed out earlier remain the
    ''' old objects and are not updated.
    ''' </summary>
    Public Function Get_5CHGs(Optional ForceRefreshList As Boolean = False) As List(Of ld_5CHG)
        Static lst5CHG As List(Of ld_5CHG) = Nothing
        If lst5CHG Is Nothing Or ForceRefreshList Then
            lst5CHG = New List(Of ld_5CHG)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5CHG" Then
                    lst5CHG.Add(oLigne)
                End If
            Next
        End If

        Return lst5CHG
    End Function


    ''' <summary>
    ''' Collects every 6COM line once; it cannot be refreshed, unlike Get_5CHGs.
    ''' </summary>
    Public Function Get_6COMs() As List(Of ld_6COM)
        Static lst6COM As List(Of ld_6COM) = Nothing
        If lst6COM Is Nothing Then
            lst6COM = New List(Of ld_6COM)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "6COM" Then
                    lst6COM.Add(oLigne)
                End If
            Next
        End If

        Return lst6COM
    End Function

    ''' <summary>
    ''' Collects every 6HRU line once, in lstTrans order, and keeps the list per instance.
    ''' </summary>
    Public Function Get_6HRUs() As List(Of ld_6HRU)
        Static lst6HRU As List(Of ld_6HRU) = Nothing
        If lst6HRU Is Nothing Then
            lst6HRU = New List(Of ld_6HRU)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "6HRU" Then
                    lst6HRU.Add(oLigne)
                End If
            Next
        End If

        Return lst6HRU
    End Function
    ''' <summary>
    ''' Collects every 5LAG line once, in lstTrans order, and keeps the list per instance.
    ''' </summary>
    Public Function Get_5LAGs() As List(Of ld_5LAG)
        Static lst5LAG As List(Of ld_5LAG) = Nothing
        If lst5LAG Is Nothing Then
            lst5LAG = New List(Of ld_5LAG)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5LAG" Then
                    lst5LAG.Add(oLigne)
                End If
            Next
        End If

        Return lst5LAG
    End Function
    ''' <summary>
    ''' Collects every 5LHG line once, in lstTrans order. A line added to lstTrans after the first
    ''' call is never included.
    ''' </summary>
    Public Function Get_5LHGs() As List(Of ld_5LHG)
        Static lst5LHG As List(Of ld_5LHG) = Nothing
        If lst5LHG Is Nothing Then
            lst5LHG = New List(Of ld_5LHG)
            For Each oLigne As LigneDownload In lstTrans
                If oLigne.Entete.GroupDesignator = "5LHG" Then
                    lst5LHG.Add(oLigne)
                End If
            Next
        End If

        Return lst5LHG
    End Function

End Class
