' Keeps a table of two-string code pairs in cCodes. Each pair is exposed through a read-only
' property that hands back the very list stored in its Friend backing field. Every pair starts
' with a group string that several codes share, such as "E", "M", "ACP" or "X", followed by a sub
' code that repeats across groups, so only both strings together tell two codes apart. SetCodes,
' reached through the Modify field, swaps the backing list of a subset of these codes for a
' caller-supplied list, and later reads of the matching cCodes property on that same instance see
' it. Nothing checks a list's size or content, so the two-element shape holds only for the initial
' values.
Namespace CodesNemaSpace
    ''' <summary>
    ''' Each instance builds its own lists, so a replacement made through one instance's Modify
    ''' leaves other cCodes instances with their initial pairs. The properties are ReadOnly only in
    ''' that their reference cannot be assigned through them. The returned List(Of String) is
    ''' mutable, so an Add, Clear or index assignment on it changes the code for every reader of
    ''' this instance.
    ''' </summary>
    Public Class cCodes

        ''' <summary>
        ''' Field initializers run inside the constructor, so Me is already the instance being built
        ''' when SetCodes receives it. SetCodes only stores that reference, so it does not matter
        ''' that the lists below are initialized after this line. Modify is a public field, so a
        ''' caller can reassign it, and later writes then go to whatever cCodes the new SetCodes was
        ''' built with.
        ''' </summary>
        Public Modify As New SetCodes(Me)

        ''' <summary>
        ''' The second string is mixed case. Contains and equality on List(Of String) compare
        ''' ordinally by default, so "Hon" and "HON" differ. No SetCodes property writes this field,
        ''' so it changes only through direct Friend access or by mutating the returned list.
        ''' </summary>
        Friend m_PrefacturationHon As New List(Of String) From {"PRE", "Hon"}
        Public ReadOnly Property PrefacturationHon() As List(Of String)
            Get
                Return m_PrefacturationHon
            End Get
        End Property

        ''' <summary>
        ''' Renew, RenewAgain, RenewCount and FirstRenew all start with "R", the same letter that
        ''' forms the R- prefix of the renewal cancel sub codes further down.
        ''' </summary>
        Friend m_Renew As New List(Of String) From {"R", "N"}
        Public ReadOnly Property Renew() As List(Of String)
            Get
                Return m_Renew
            End Get
        End Property
        ''' <summary>
        ''' RenewAgain and FirstRenew both start as {"R","R"} but are separate list objects.
        ''' Comparing contents cannot tell them apart, and replacing one through Modify leaves the
        ''' other unchanged.
        ''' </summary>
        Friend m_RenewAgain As New List(Of String) From {"R", "R"}
        Public ReadOnly Property RenewAgain() As List(Of String)
            Get
                Return m_RenewAgain
            End Get
        End Property
        ''' <summary>
        ''' Count-style pairs put "C" after their group letter: R here, N in NewPoliceCount and X in
        ''' CancelCount. NewPropCon has the same shape with P. None of these four has a SetCodes
        ''' setter.
        ''' </summary>
        Friend m_RenewCount As New List(Of String) From {"R", "C"}
        Public ReadOnly Property RenewCount() As List(Of String)
            Get
                Return m_RenewCount
            End Get
        End Property
        ''' <summary>
        ''' The DUP and DEP groups both use P and X as sub codes. Matching on the second string
        ''' alone would therefore confuse PropDuplicata with PropDeplace and AnnulDuplicata with
        ''' AnnulDeplace. No DUP or DEP pair has a setter.
        ''' </summary>
        Friend m_NewDuplicata As New List(Of String) From {"DUP", "N"}
        Public ReadOnly Property NewDuplicata() As List(Of String)
            Get
                Return m_NewDuplicata
            End Get
        End Property
        Friend m_PropDuplicata As New List(Of String) From {"DUP", "P"}
        Public ReadOnly Property PropDuplicata() As List(Of String)
            Get
                Return m_PropDuplicata
            End Get
        End Property
        Friend m_AnnulDuplicata As New List(Of String) From {"DUP", "X"}
        Public ReadOnly Property AnnulDuplicata() As List(Of String)
            Get
                Return m_AnnulDuplicata
            End Get
        End Property
        Friend m_RenewDeplacer As New List(Of String) From {"DEP", "R"}
        ''' <summary>
        ''' The property name RenewDeplace and the field name m_RenewDeplacer differ, so code in the
        ''' assembly that writes the field directly must use the field's name.
        ''' </summary>
        Public ReadOnly Property RenewDeplace() As List(Of String)
            Get
                Return m_RenewDeplacer
            End Get
        End Property
        Friend m_PropDeplacer As New List(Of String) From {"DEP", "P"}
        Public ReadOnly Property PropDeplace() As List(Of String)
            Get
                Return m_PropDeplacer
            End Get
        End Property
        Friend m_AnnulDeplacer As New List(Of String) From {"DEP", "X"}
        Public ReadOnly Property AnnulDeplace() As List(Of String)
            Get
                Return m_AnnulDeplacer
            End Get
        End Property
        ''' <summary>
        ''' NewProp, NewPropCon and Quote2Prop all start with "P". The same letter appears before
        ''' the hyphen in PropCancel and as the second string of Prop2New.
        ''' </summary>
        Friend m_NewProp As New List(Of String) From {"P", "N"}
        Public ReadOnly Property NewProp() As List(Of String)
            Get
                Return m_NewProp
            End Get
        End Property
        Friend m_NewPropCon As New List(Of String) From {"P", "C"}
        Public ReadOnly Property NewPropCon() As List(Of String)
            Get
                Return m_NewPropCon
            End Get
        End Property
        ''' <summary>
        ''' Integration shares its second string "N" with Renew, NewProp, NewQuote and NewPolice, so
        ''' only the first string "I" sets it apart.
        ''' </summary>
        Friend m_integration As New List(Of String) From {"I", "N"}
        Public ReadOnly Property Integration() As List(Of String)
            Get
                Return m_integration
            End Get
        End Property
        Friend m_NewQuote As New List(Of String) From {"Q", "N"}
        Public ReadOnly Property NewQuote() As List(Of String)
            Get
                Return m_NewQuote
            End Get
        End Property
        ''' <summary>
        ''' The second string has two characters ("RL"), unlike the one-letter sub code of NewQuote
        ''' in the same Q group.
        ''' </summary>
        Friend m_RelunchQuote As New List(Of String) From {"Q", "RL"}
        Public ReadOnly Property RelunchQuote() As List(Of String)
            Get
                Return m_RelunchQuote
            End Get
        End Property
        ''' <summary>
        ''' Within the N group, NewPolice is {"N","N"}. Quote2New, Prop2New and NewPoliceCount keep
        ''' "N" first and change the second string to Q, P or C.
        ''' </summary>
        Friend m_NewPolice As New List(Of String) From {"N", "N"}
        Public ReadOnly Property NewPolice() As List(Of String)
            Get
                Return m_NewPolice
            End Get
        End Property
        ''' <summary>
        ''' Conversion pairs put the target group's letter first and the source group's letter
        ''' second: Quote2New is N then Q, Prop2New is N then P, and Quote2Prop is P then Q. N, P
        ''' and Q are the first strings of NewPolice, NewProp and NewQuote.
        ''' </summary>
        Friend m_Quote2New As New List(Of String) From {"N", "Q"}
        Public ReadOnly Property Quote2New() As List(Of String)
            Get
                Return m_Quote2New
            End Get
        End Property
        Friend m_Prop2New As New List(Of String) From {"N", "P"}
        Public ReadOnly Property Prop2New() As List(Of String)
            Get
                Return m_Prop2New
            End Get
        End Property
        Friend m_NewPoliceCount As New List(Of String) From {"N", "C"}
        Public ReadOnly Property NewPoliceCount() As List(Of String)
            Get
                Return m_NewPoliceCount
            End Get
        End Property
        Friend m_FirstRenew As New List(Of String) From {"R", "R"}
        Public ReadOnly Property FirstRenew() As List(Of String)
            Get
                Return m_FirstRenew
            End Get
        End Property
        ''' <summary>
        ''' Cancel pairs all start with "X", and their second string joins a kind letter and a
        ''' suffix with a hyphen. QuoteCancel gives Q-Z and PropCancel gives P-Z. NewPolice cancels
        ''' take N- and renewals take R-, followed by T for PleinTerme, C for CourTerme or Z for
        ''' NonRequis, so RenewCancelCourTerme is R-C.
        ''' </summary>
        Friend m_QuoteCancel As New List(Of String) From {"X", "Q-Z"}
        Public ReadOnly Property QuoteCancel() As List(Of String)
            Get
                Return m_QuoteCancel
            End Get
        End Property
        Friend m_PropCancel As New List(Of String) From {"X", "P-Z"}
        Public ReadOnly Property PropCancel() As List(Of String)
            Get
                Return m_PropCancel
            End Get
        End Property
        ''' <summary>
        ''' N-T, N-C and N-Z differ only in their last character, so the strings of all three
        ''' NewPolice cancellations begin with "N-".
        ''' </summary>
        Friend m_NewCancelPleinTerme As New List(Of String) From {"X", "N-T"}
        Public ReadOnly Property NewCancelPleinTerme() As List(Of String)
            Get
                Return m_NewCancelPleinTerme
            End Get
        End Property
        Friend m_NewCancelCourTerme As New List(Of String) From {"X", "N-C"}
        Public ReadOnly Property NewCancelCourTerme() As List(Of String)
            Get
                Return m_NewCancelCourTerme
            End Get
        End Property
        Friend m_NewCancelNonRequis As New List(Of String) From {"X", "N-Z"}
        Public ReadOnly Property NewCancelNonRequis() As List(Of String)
            Get
                Return m_NewCancelNonRequis
            End Get
        End Property
        ''' <summary>
        ''' The renewal cancellations repeat the T, C and Z suffixes of the NewPolice ones with R in
        ''' place of N.
        ''' </summary>
        Friend m_RenewCancelPleinTerme As New List(Of String) From {"X", "R-T"}
        Public ReadOnly Property RenewCancelPleinTerme() As List(Of String)
            Get
                Return m_RenewCancelPleinTerme
            End Get
        End Property
        Friend m_RenewCancelCourTerme As New List(Of String) From {"X", "R-C"}
        Public ReadOnly Property RenewCancelCourTerme() As List(Of String)
            Get
                Return m_RenewCancelCourTerme
            End Get
        End Property
        Friend m_RenewCancelNonRequis As New List(Of String) From {"X", "R-Z"}
        Public ReadOnly Property RenewCancelNonRequis() As List(Of String)
            Get
                Return m_RenewCancelNonRequis
            End Get
        End Property
        ''' <summary>
        ''' CancelCount uses a plain "C" with no hyphen, so it does not equal the hyphenated cancel
        ''' sub codes that end in C, such as N-C or R-C.
        ''' </summary>
        Friend m_CancelCount As New List(Of String) From {"X", "C"}
        Public ReadOnly Property CancelCount() As List(Of String)
            Get
                Return m_CancelCount
            End Get
        End Property
        ''' <summary>
        ''' Quote2Prop sits apart from the other conversion pairs, but it follows the same
        ''' target-then-source order: P from NewProp, then Q from NewQuote.
        ''' </summary>
        Friend m_Quote2Prop As New List(Of String) From {"P", "Q"}
        Public ReadOnly Property Quote2Prop() As List(Of String)
            Get
                Return m_Quote2Prop
            End Get
        End Property
        ''' <summary>
        ''' Raison_Annul and Avenant both have a lone hyphen as their second string, the character
        ''' that separates the two parts of the cancel sub codes above. Only the first string, X or
        ''' A, tells them apart.
        ''' </summary>
        Friend m_Raison_Annul As New List(Of String) From {"X", "-"}
        Public ReadOnly Property Raison_Annul() As List(Of String)
            Get
                Return m_Raison_Annul
            End Get
        End Property
        Friend m_Avenant As New List(Of String) From {"A", "-"}
        Public ReadOnly Property Avenant() As List(Of String)
            Get
                Return m_Avenant
            End Get
        End Property
        '--Encaissement
        Friend m_Encaissement_ChequeScanne As New List(Of String) From {"E", "CS"}
        ''' <summary>
        ''' Encaissement pairs start with "E". Their second strings recur under the M
        ''' (Remboursement) and ACP (Acompte) groups, so {E,V}, {M,V} and {ACP,V} differ only by
        ''' their first string. This scanned-cheque pair has no SetCodes setter.
        ''' </summary>
        Public ReadOnly Property Encaissement_ChequeScanne() As List(Of String)
            Get
                Return m_Encaissement_ChequeScanne
            End Get
        End Property
        Friend m_Encaissement_Cheque As New List(Of String) From {"E", "C"}
        Public ReadOnly Property Encaissement_Cheque() As List(Of String)
            Get
                Return m_Encaissement_Cheque
            End Get
        End Property
        ''' <summary>
        ''' The finance payment pairs use "F" as their first string rather than "E", while reusing
        ''' the C, CS and D sub codes of the E group.
        ''' </summary>
        Friend m_Encaissement_FinanceCheque As New List(Of String) From {"F", "C"}
        Public ReadOnly Property Encaissement_FinanceCheque() As List(Of String)
            Get
                Return m_Encaissement_FinanceCheque
            End Get
        End Property
        Friend m_Encaissement_FinanceChequeScanned As New List(Of String) From {"F", "CS"}
        Public ReadOnly Property Encaissement_FinanceChequeScanned() As List(Of String)
            Get
                Return m_Encaissement_FinanceChequeScanned
            End Get
        End Property
        Friend m_Encaissement_FinanceDepot As New List(Of String) From {"F", "D"}
        Public ReadOnly Property Encaissement_FinanceDepot() As List(Of String)
            Get
                Return m_Encaissement_FinanceDepot
            End Get
        End Property
        ''' <summary>
        ''' This finance pair starts with "J", the first string of Ajustement and AjustementSous,
        ''' and has "F" as its second string. Grouping codes by first string therefore puts it
        ''' beside the adjustments, not the other F pairs.
        ''' </summary>
        Friend m_Encaissement_FinanceTransfert As New List(Of String) From {"J", "F"}
        Public ReadOnly Property Encaissement_FinanceTransfert() As List(Of String)
            Get
                Return m_Encaissement_FinanceTransfert
            End Get
        End Property
        Friend m_Encaissement_Argent As New List(Of String) From {"E", "A"}
        Public ReadOnly Property Encaissement_Argent() As List(Of String)
            Get
                Return m_Encaissement_Argent
            End Get
        End Property
        Friend m_Encaissement_Debit As New List(Of String) From {"E", "D"}
        Public ReadOnly Property Encaissement_Debit() As List(Of String)
            Get
                Return m_Encaissement_Debit
            End Get
        End Property
        Friend m_Encaissement_Master As New List(Of String) From {"E", "M"}
        Public ReadOnly Property Encaissement_Master() As List(Of String)
            Get
                Return m_Encaissement_Master
            End Get
        End Property
        Friend m_Encaissement_Visa As New List(Of String) From {"E", "V"}
        Public ReadOnly Property Encaissement_Visa() As List(Of String)
            Get
                Return m_Encaissement_Visa
            End Get
        End Property
        Friend m_Encaissement_Amex As New List(Of String) From {"E", "AE"}
        Public ReadOnly Property Encaissement_Amex() As List(Of String)
            Get
                Return m_Encaissement_Amex
            End Get
        End Property
        Friend m_Encaissement_PPA As New List(Of String) From {"E", "P"}
        Public ReadOnly Property Encaissement_PPA() As List(Of String)
            Get
                Return m_Encaissement_PPA
            End Get
        End Property
        ''' <summary>
        ''' The asterisk is stored as data. List comparisons treat it literally, so only an exact
        ''' "*" matches. Remboursement_Ajustement and Ajustement reuse it under M and J.
        ''' </summary>
        Friend m_Encaissement_Ajustement As New List(Of String) From {"E", "*"}
        Public ReadOnly Property Encaissement_Ajustement() As List(Of String)
            Get
                Return m_Encaissement_Ajustement
            End Get
        End Property
        ''' <summary>
        ''' The Amex, Email and TransfertDirect pairs, here and in the M and ACP groups, have no
        ''' SetCodes setters. The Cheque, Argent, Debit, Master, Visa, PPA and Ajustement pairs of
        ''' the E and M groups do have setters.
        ''' </summary>
        Friend m_Encaissement_Email As New List(Of String) From {"E", "EM"}
        Public ReadOnly Property Encaissement_Email() As List(Of String)
            Get
                Return m_Encaissement_Email
            End Get
        End Property
        Friend m_Encaissement_TransfertDirect As New List(Of String) From {"E", "TD"}
        Public ReadOnly Property Encaissement_TransfertDirect() As List(Of String)
            Get
                Return m_Encaissement_TransfertDirect
            End Get
        End Property
        '--Remboursement
        Friend m_Remboursement_Cheque As New List(Of String) From {"M", "C"}
        ''' <summary>
        ''' Remboursement pairs mirror the Encaissement sub codes with "M" first, except that CS has
        ''' no M counterpart.
        ''' </summary>
        Public ReadOnly Property Remboursement_Cheque() As List(Of String)
            Get
                Return m_Remboursement_Cheque
            End Get
        End Property
        Friend m_Remboursement_Argent As New List(Of String) From {"M", "A"}
        Public ReadOnly Property Remboursement_Argent() As List(Of String)
            Get
                Return m_Remboursement_Argent
            End Get
        End Property
        Friend m_Remboursement_Debit As New List(Of String) From {"M", "D"}
        Public ReadOnly Property Remboursement_Debit() As List(Of String)
            Get
                Return m_Remboursement_Debit
            End Get
        End Property
        ''' <summary>
        ''' Remboursement_Master is {M,M}, so equal first and second strings form a valid pair here.
        ''' </summary>
        Friend m_Remboursement_Master As New List(Of String) From {"M", "M"}
        Public ReadOnly Property Remboursement_Master() As List(Of String)
            Get
                Return m_Remboursement_Master
            End Get
        End Property
        Friend m_Remboursement_Visa As New List(Of String) From {"M", "V"}
        Public ReadOnly Property Remboursement_Visa() As List(Of String)
            Get
                Return m_Remboursement_Visa
            End Get
        End Property
        Friend m_Remboursement_Amex As New List(Of String) From {"M", "AE"}
        Public ReadOnly Property Remboursement_Amex() As List(Of String)
            Get
                Return m_Remboursement_Amex
            End Get
        End Property
        Friend m_Remboursement_PPA As New List(Of String) From {"M", "P"}
        Public ReadOnly Property Remboursement_PPA() As List(Of String)
            Get
                Return m_Remboursement_PPA
            End Get
        End Property
        Friend m_Remboursement_Ajustement As New List(Of String) From {"M", "*"}
        Public ReadOnly Property Remboursement_Ajustement() As List(Of String)
            Get
                Return m_Remboursement_Ajustement
            End Get
        End Property
        Friend m_Remboursement_Email As New List(Of String) From {"M", "EM"}
        Public ReadOnly Property Remboursement_Email() As List(Of String)
            Get
                Return m_Remboursement_Email
            End Get
        End Property
        Friend m_Remboursement_TransfertDirect As New List(Of String) From {"M", "TD"}
        Public ReadOnly Property Remboursement_TransfertDirect() As List(Of String)
            Get
                Return m_Remboursement_TransfertDirect
            End Get
        End Property
        ''' <summary>
        ''' DIV groups Charge_NSF with the two interest pairs, whose second strings are longer tags
        ''' (NSF, INTNP, INTFn). Of the three, only Charge_NSF can be replaced through SetCodes.
        ''' </summary>
        Friend m_Charge_NSF As New List(Of String) From {"DIV", "NSF"}
        Public ReadOnly Property Charge_NSF() As List(Of String)
            Get
                Return m_Charge_NSF
            End Get
        End Property
        ''' <summary>
        ''' Ajustement and AjustementSous share "J" with Encaissement_FinanceTransfert and differ
        ''' from it only by their second string.
        ''' </summary>
        Friend m_Ajustement As New List(Of String) From {"J", "*"}
        Public ReadOnly Property Ajustement() As List(Of String)
            Get
                Return m_Ajustement
            End Get
        End Property
        Friend m_AjustementSous As New List(Of String) From {"J", "S"}
        Public ReadOnly Property AjustementSous() As List(Of String)
            Get
                Return m_AjustementSous
            End Get
        End Property
        ''' <summary>
        ''' Transfert pairs take "T" first and reuse as second string the group letters E and M of
        ''' the Encaissement and Remboursement pairs.
        ''' </summary>
        Friend m_Transfert_Encaissement As New List(Of String) From {"T", "E"}
        Public ReadOnly Property Transfert_Encaissement() As List(Of String)
            Get
                Return m_Transfert_Encaissement
            End Get
        End Property
        Friend m_Transfert_Remboursement As New List(Of String) From {"T", "M"}
        Public ReadOnly Property Transfert_Remboursement() As List(Of String)
            Get
                Return m_Transfert_Remboursement
            End Get
        End Property
        Friend m_Interet_NonPaiement As New List(Of String) From {"DIV", "INTNP"}
        Public ReadOnly Property Interet_NonPaiement() As List(Of String)
            Get
                Return m_Interet_NonPaiement
            End Get
        End Property
        ''' <summary>
        ''' INTFn keeps a lowercase n, so an ordinal comparison with INTFN fails.
        ''' </summary>
        Friend m_Interet_Finance As New List(Of String) From {"DIV", "INTFn"}
        Public ReadOnly Property Interet_Finance() As List(Of String)
            Get
                Return m_Interet_Finance
            End Get
        End Property
        '' Acompte
        Friend m_Acompte_Argent As New List(Of String) From {"ACP", "A"}
        ''' <summary>
        ''' Acompte pairs use "ACP" and every E-group sub code except "*". None has a SetCodes
        ''' setter, so they change only through direct field access or by mutating the returned
        ''' list.
        ''' </summary>
        Public ReadOnly Property Acompte_Argent() As List(Of String)
            Get
                Return m_Acompte_Argent
            End Get
        End Property
        Friend m_Acompte_Amex As New List(Of String) From {"ACP", "AE"}
        Public ReadOnly Property Acompte_Amex() As List(Of String)
            Get
                Return m_Acompte_Amex
            End Get
        End Property
        Friend m_Acompte_Cheque As New List(Of String) From {"ACP", "C"}
        Public ReadOnly Property Acompte_Cheque() As List(Of String)
            Get
                Return m_Acompte_Cheque
            End Get
        End Property
        Friend m_Acompte_ChequeScanned As New List(Of String) From {"ACP", "CS"}
        Public ReadOnly Property Acompte_ChequeScanned() As List(Of String)
            Get
                Return m_Acompte_ChequeScanned
            End Get
        End Property
        Friend m_Acompte_Debit As New List(Of String) From {"ACP", "D"}
        Public ReadOnly Property Acompte_Debit() As List(Of String)
            Get
                Return m_Acompte_Debit
            End Get
        End Property
        Friend m_Acompte_Master As New List(Of String) From {"ACP", "M"}
        Public ReadOnly Property Acompte_Master() As List(Of String)
            Get
                Return m_Acompte_Master
            End Get
        End Property
        Friend m_Acompte_PPA As New List(Of String) From {"ACP", "P"}
        Public ReadOnly Property Acompte_PPA() As List(Of String)
            Get
                Return m_Acompte_PPA
            End Get
        End Property
        Friend m_Acompte_Visa As New List(Of String) From {"ACP", "V"}
        Public ReadOnly Property Acompte_Visa() As List(Of String)
            Get
                Return m_Acompte_Visa
            End Get
        End Property
        Friend m_Acompte_Email As New List(Of String) From {"ACP", "EM"}
        Public ReadOnly Property Acompte_Email() As List(Of String)
            Get
                Return m_Acompte_Email
            End Get
        End Property
        Friend m_Acompte_TransfertDirect As New List(Of String) From {"ACP", "TD"}
        Public ReadOnly Property Acompte_TransfertDirect() As List(Of String)
            Get
                Return m_Acompte_TransfertDirect
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each setter assigns the given list straight to the matching Friend field, with no copy, size
    ''' check or Nothing check. Later changes the caller makes to that same list therefore change
    ''' the code too. Passing Nothing makes the matching cCodes property return Nothing. Lists read
    ''' from the getter before the assignment still point to the old list.
    ''' </summary>
    Public Class SetCodes
        Private m_Codes As cCodes
        ''' <summary>
        ''' Codes is the instance whose fields get replaced, and cCodes passes itself. A Nothing
        ''' argument is accepted here, but every setter then throws NullReferenceException when
        ''' used.
        ''' </summary>
        Sub New(Codes As cCodes)
            m_Codes = Codes
        End Sub

        ''' <summary>
        ''' Replaces only RenewAgain. FirstRenew holds an equal pair in its own list and keeps it.
        ''' </summary>
        Public WriteOnly Property RenewAgain() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_RenewAgain = value
            End Set
        End Property
        ''' <summary>
        ''' Each setter has the same name as the cCodes getter it affects, so a list set through
        ''' Modify.Charge_NSF is read back through Charge_NSF on the same instance.
        ''' </summary>
        Public WriteOnly Property Charge_NSF() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Charge_NSF = value
            End Set
        End Property
        ''' <summary>
        ''' Assigning {"M","V2"} to Remboursement_Visa, for example, changes what that getter
        ''' returns, while Encaissement_Visa and Acompte_Visa keep V.
        ''' </summary>
        Public WriteOnly Property Remboursement_Ajustement() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_Ajustement = value
            End Set
        End Property
        Public WriteOnly Property Remboursement_Visa() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_Visa = value
            End Set
        End Property
        Public WriteOnly Property Remboursement_PPA() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_PPA = value
            End Set
        End Property
        Public WriteOnly Property Remboursement_Master() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_Master = value
            End Set
        End Property
        Public WriteOnly Property Remboursement_Debit() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_Debit = value
            End Set
        End Property
        Public WriteOnly Property Remboursement_Argent() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_Argent = value
            End Set
        End Property
        Public WriteOnly Property Remboursement_Cheque() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Remboursement_Cheque = value
            End Set
        End Property
        ''' <summary>
        ''' The Encaissement setters cover the same seven payment kinds as the Remboursement block
        ''' above.
        ''' </summary>
        Public WriteOnly Property Encaissement_Ajustement() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_Ajustement = value
            End Set
        End Property
        Public WriteOnly Property Encaissement_Visa() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_Visa = value
            End Set
        End Property
        Public WriteOnly Property Encaissement_PPA() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_PPA = value
            End Set
        End Property
        Public WriteOnly Property Encaissement_Master() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_Master = value
            End Set
        End Property
        Public WriteOnly Property Encaissement_Debit() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_Debit = value
            End Set
        End Property
        Public WriteOnly Property Encaissement_Argent() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_Argent = value
            End Set
        End Property
        Public WriteOnly Property Encaissement_Cheque() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Encaissement_Cheque = value
            End Set
        End Property
        ''' <summary>
        ''' Replacing Avenant leaves Raison_Annul, the other lone-hyphen pair, unchanged.
        ''' </summary>
        Public WriteOnly Property Avenant() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Avenant = value
            End Set
        End Property
        Public WriteOnly Property Raison_Annul() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Raison_Annul = value
            End Set
        End Property
        ''' <summary>
        ''' All six hyphenated cancel pairs plus QuoteCancel and PropCancel can be replaced, but
        ''' CancelCount cannot. A replacement list need not keep the X first string or the hyphen
        ''' form.
        ''' </summary>
        Public WriteOnly Property RenewCancelNonRequis() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_RenewCancelNonRequis = value
            End Set
        End Property
        Public WriteOnly Property RenewCancelCourTerme() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_RenewCancelCourTerme = value
            End Set
        End Property
        Public WriteOnly Property RenewCancelPleinTerme() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_RenewCancelPleinTerme = value
            End Set
        End Property
        Public WriteOnly Property NewCancelNonRequis() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_NewCancelNonRequis = value
            End Set
        End Property
        Public WriteOnly Property NewCancelCourTerme() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_NewCancelCourTerme = value
            End Set
        End Property
        Public WriteOnly Property NewCancelPleinTerme() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_NewCancelPleinTerme = value
            End Set
        End Property
        Public WriteOnly Property QuoteCancel() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_QuoteCancel = value
            End Set
        End Property
        Public WriteOnly Property PropCancel() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_PropCancel = value
            End Set
        End Property
        ''' <summary>
        ''' The conversion setters change only the conversion pairs. NewProp, NewQuote and NewPolice
        ''' have their own setters below, so changing a group letter in one pair is not carried over
        ''' to the others.
        ''' </summary>
        Public WriteOnly Property Prop2New() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Prop2New = value
            End Set
        End Property
        Public WriteOnly Property Quote2New() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Quote2New = value
            End Set
        End Property
        Public WriteOnly Property Quote2Prop() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Quote2Prop = value
            End Set
        End Property
        Public WriteOnly Property FirstRenew() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_FirstRenew = value
            End Set
        End Property
        ''' <summary>
        ''' Renew can be replaced, but RenewCount and RenewDeplace cannot.
        ''' </summary>
        Public WriteOnly Property Renew() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_Renew = value
            End Set
        End Property
        Public WriteOnly Property NewQuote() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_NewQuote = value
            End Set
        End Property
        Public WriteOnly Property NewProp() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_NewProp = value
            End Set
        End Property
        ''' <summary>
        ''' NewPolice is settable while NewPoliceCount is not, so after a change the two may no
        ''' longer share their first string.
        ''' </summary>
        Public WriteOnly Property NewPolice() As List(Of String)
            Set(value As List(Of String))
                Me.m_Codes.m_NewPolice = value
            End Set
        End Property

    End Class
End Namespace
