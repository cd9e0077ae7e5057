' Registers SQL fragments for the accounting reports. For each report name it passes a query text
' and an UpdateRapportCol selector to UpdateRapportTable.UpdateTable. A single routine reuses two
' locals: it sets the report name and the SQL text, then makes the call, so each call must come
' right after its own two assignments. The texts keep format placeholders such as {0} and {1}
' unfilled. Most of them split each GLOperation row into a source-side row and a destination-side
' row with UNION ALL. The sign given to each side decides how a report's balances add up.
Partial Public Module Changement_1_10

#Region "Rapport"
    ''' <summary>
    ''' Runs the calls in a fixed order. BilanReport1, Taxes, DetailsEmp, payable_producteur and
    ''' ConcilliationBancaire are each passed more than once, either with a different
    ''' UpdateRapportCol value or, for DetailsEmp, with the same one. So moving a block changes
    ''' which text UpdateTable receives last for that name and selector.
    ''' </summary>
    Private Sub CorrectionRapportComptabilite()
        Dim Table = "BalVerif"
        ' Trial-balance source: every GLCode row is LEFT JOINed to operations, so a code with no
        ' activity still appears, with NULL amounts. Each operation yields one row per non-zero
        ' side, and the other side is forced to 0. For example, 100 moved from code 5 to code 7
        ' gives (5,0,100) and (0,7,100). Both keep +100 here. {0} sits directly after a WHERE
        ' condition with no AND, so whatever fills it must begin with its own AND.
        Dim SQLQuery = "GLCode AS GC 
LEFT JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
{0}
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
{0}
)AS GO
  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`"
        ' The Tables selector is used for the FROM/JOIN/WHERE body of a report. The texts passed
        ' with it start at the first table, not at SELECT.
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "BilanReport1"
        ' Same split as BalVerif, but the destination side is negated and inactive codes are
        ' dropped. With the 100 transfer from code 5 to code 7, code 5 sums to +100 and code 7 to
        ' -100, so the balance sheet nets debits against credits.
        SQLQuery = "GLCode AS GC 
LEFT JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
{0}
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, (Amount * -1), DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0 
{0}
)AS GO
  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`
WHERE GC.Active"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "DetailsEmp"
        ' Payroll details per employer. The first branch is the header part, with the employer
        ' filter in {0}. The UNION ALL branch builds per-cheque amounts from an inner select. That
        ' select picks CodeGL as the source code when present, else the destination code. It also
        ' flips the sign of the amounts posted to codes {4}, {6} and {8}, so each pair ({3},{4}),
        ' ({5},{6}), ({7},{8}) nets to one column. MontantRetenu is gross minus net: with 1000 on
        ' {1} and 800 on {2}, it is 1000 + (-800) = 200.
        SQLQuery = "GLOperation AS GO
JOIN GLTransaction AS GT 
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
JOIN GLEmployer AS GE
  ON GE.`PKGLEmployer` = GO.`FKPourEntity`
WHERE {0}
UNION ALL
SELECT 
GO.FKPourEntity,
GO.DateEffective,
DateDlk(GO.DateEffective,0) AS DisplayDateFR,
DateDlk(GO.DateEffective,1) AS DisplayDateEN,
GO.NoCheque,
SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
0 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "JournalAchat"
        ' Purchase journal. The first branch groups per invoice and only uses operations with no
        ' FKGLInvoicePay; {1} and {0} are both joined with AND. The second branch lists one line
        ' per operation side. It shows the amount in the first money column when the row is a
        ' destination row (FKCodeSource = 0) and in the second when it is a source row. The code
        ' is looked up by whichever side is set. UNION ALL matches columns by position, so this
        ' select list must keep the count and order of the header branch's list.
        SQLQuery = "GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
LEFT JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GO.FKGLInvoicePay IS NULL AND {1}
AND {0}
  GROUP BY GI.PKGLInvoice  
UNION ALL
SELECT '' AS DatePeriode, '' AS NoReference, GO.NoReference AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.`Name`, IF(GO.FKCodeSource = 0,GO.Amount,0), IF(GO.FKCodeSource <> 0,GO.Amount,0), GO.FKCodeSource, GO.FKCodeDestination, GI.PKGLInvoice, 0
FROM GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`  
JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, `FKGLInvoicePay`, NoReference
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, FKGLInvoicePay, NoReference
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL  
)AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
LEFT JOIN GLCode AS GC
  ON IF(GO.`FKCodeSource` = 0, GO.FKCOdeDestination, GO.FKCodeSource) = GC.`PKGLCode`
WHERE GO.FKGLInvoicePay IS NULL AND {1}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "JournalEncaissement"
        ' Receipts journal. The GF subquery collects the distinct transactions that have at least
        ' one operation matching {0} and {1}. The outer join then lists every operation of those
        ' transactions, including ones that do not match the filters themselves. A transaction
        ' therefore shows all its lines once any one of them qualifies.
        SQLQuery = "GLOperation AS GO 
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.`FKGLTransaction`
JOIN Employers AS E
  ON E.PKEmployer = GO.FKEmployerFait
WHERE {0} AND {1}
UNION ALL
SELECT '' AS NoReference, '' AS DatePeriode, GO.NoReference AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.Name, IF(GO.`FKCodeSource` = 0,GO.Amount,0), IF(GO.`FKCodeSource` <> 0,GO.Amount,0), 0 AS NeeToBeBold, GO.`FKCodeSource`, GO.`FKCodeDestination`, GT.PKGLTransaction 
FROM GLTransaction AS GT
JOIN
(SELECT DISTINCT GO.FKGLTransaction 
FROM GLOperation AS GO 
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.`FKGLTransaction`
WHERE {0} AND {1}) AS GF
ON GF.FKGLTransaction = GT.PKGLTransaction
JOIN GLOperation AS GO
  ON GO.FKGLTransaction = GT.PKGLTransaction  
JOIN GLCode AS GC
  ON GC.PKGLCode = IF(GO.FKCodeSource = 0, GO.FKCodeDestination, GO.FKCodeSource)"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "JournalVente"
        ' Sales journal. The structure is the same as the purchase journal, but GLCode is joined
        ' with an OR on either side. NoTransaction and Ref come in the opposite positions, which
        ' matters because UNION ALL aligns columns by position.
        SQLQuery = "GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
LEFT JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GO.FKGLInvoicePay IS NULL AND {1}
AND {0}
  GROUP BY GI.PKGLInvoice  
UNION ALL
SELECT '' AS DatePeriode, '' AS NoReference, GT.PKGLTransaction AS NoTransaction, GO.NoReference AS Ref, GC.`Code`, GC.`Name`, IF(GO.FKCodeSource = 0,GO.Amount,0), IF(GO.FKCodeSource <> 0,GO.Amount,0), GO.FKCodeSource, GO.FKCodeDestination, GI.PKGLInvoice, 0
FROM GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`  
JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, `FKGLInvoicePay`, NoReference
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode, FKGLInvoicePay, NoReference
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
  AND {0} AND  FKGLInvoicePay IS NULL  
)AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
LEFT JOIN GLCode AS GC
  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`
WHERE GO.FKGLInvoicePay IS NULL AND {1}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "SommaireChrono"
        ' Client aging. The first branch takes invoice operations that are unpaid (FKGLInvoicePay
        ' IS NULL) and have no destination code, and keeps their amounts positive. The second
        ' takes the paid, source-less ones and negates them into the matching Neg buckets. Buckets
        ' are measured back from date {1}. A row 45 days before {1} is older than one month but
        ' not older than two, so it lands in 30Pos or 30Neg. A row exactly three months back falls
        ' into 60, because the 90 test is strict. Rows dated on or after {1} land in no bucket but
        ' still count in Amount.
        SQLQuery = "(SELECT FKPourEntity, PourEntityName, Amount, DatePeriode,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0)) AS 90Pos,
0 AS 90Neg,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount,0))  AS 60Pos,
0 AS 60Neg,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount,0)) AS 30Pos,
0 AS 30Neg,
(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount,0)) AS CurrentPos,
0 AS CurrentNeg
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
  ON GT.FKGLInvoice = GI.`PKGLInvoice`
JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.PKGLTransaction
  AND FKCodeDestination = 0
  AND `FKGLInvoicePay` IS NULL
WHERE GO.FKPourEntityType = 'Client' AND {2}
UNION ALL
SELECT FKPourEntity, PourEntityName, Amount * -1, DatePeriode,
0 AS 90Pos,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 90Neg,
0  AS 60Pos,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -2 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -3 MONTH),Amount * -1,0)) AS 60Neg,
0 AS 30Pos,
(IF(GO.`DatePeriode` < ADDDATE('{1}', INTERVAL -1 MONTH) AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -2 MONTH),Amount * -1,0)) AS 30Neg,
0 AS CurrentPos,
(IF(GO.`DatePeriode` < '{1}' AND GO.DatePeriode >= ADDDATE('{1}', INTERVAL -1 MONTH),Amount * -1,0)) AS CurrentNeg
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
  ON GT.FKGLInvoice = GI.`PKGLInvoice`
JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.PKGLTransaction
  AND FKCodeSource = 0
  AND `FKGLInvoicePay` IS NOT NULL
WHERE GO.FKPourEntityType = 'Client' AND {2}) AS GO"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "Taxes"
        ' Tax summary body. Sales are invoice type 1 and purchases type 2. Only taxable
        ' transactions with a non-zero Montant are kept. DISTINCT on (FKGLTransaction,
        ' PourEntityName) stops one transaction from being repeated once per operation line.
        SQLQuery = "GLInvoice AS GI
JOIN GLTransaction AS GT
ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
JOIN (SELECT DISTINCT FKGLTransaction, PourEntityName FROM GLOperation WHERE {0}) AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GI.`FKInvoiceType` = 1 AND GT.`Montant` <> 0 AND GT.`Taxable` AND {1}
UNION ALL
SELECT 'Achat' AS DescFR, 
'Purchase' AS DescEN,
SUM(GT.`Montant`) AS Montant, 
SUM(GT.`TPS`) AS TaxeFed, 
SUM(GT.`TVQ`) AS TaxeProv, 
SUM(GT.`Montant` + GT.TPS + GT.TVQ) AS Total, 
0 as NeeToBeBold, 
0 AS TaxeFedSigne, 
0 AS TaxeProvSigne, 
MIN(GT.PKGLTransaction) AS PKGLTransaction,
GO.PourEntityName
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
JOIN (SELECT DISTINCT FKGLTransaction, PourEntityName FROM GLOperation WHERE {0}) AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GI.`FKInvoiceType` = 2 AND GT.`Montant` <> 0 AND GT.`Taxable` AND {1}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "SomVersement"
        ' Remittance lines. Each operation contributes a row for each side whose code is in the
        ' key list {0}, and zero amounts are skipped. An operation whose source and destination
        ' are both listed therefore appears twice, once per side.
        SQLQuery = "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeSource`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}) AS GI"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "SomVersementFed"
        ' Same text as SomVersement, registered under the federal report name; the list in {0}
        ' decides which codes it covers.
        SQLQuery = "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeSource`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}) AS GI"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "SomVersementProv"
        ' Same text again, registered under the provincial report name.
        SQLQuery = "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeSource`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}) AS GI"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "EtatResultat"
        ' Income statement. This is the opposite convention to BilanReport1: the source side is
        ' negated and the destination side kept. The join uses whichever side is non-zero, and
        ' inactive codes are dropped.
        SQLQuery = "GLCode AS GC 
LEFT JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, (Amount * -1) AS Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
{0}
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
{0}
)AS GO
  ON IF(GO.`FKCodeSource` = 0, GO.FKCodeDestination, GO.FKCodeSource) = GC.`PKGLCode`
WHERE GC.Active"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)

        Table = "TaxeDetail"
        ' Footer totals per tax kind. Sales read operations with no destination code; purchases
        ' read operations with no source code. Montant only sums lines flagged for neither tax.
        ' The Signe columns negate purchase taxes: a sale carrying 5 of TPS gives +5 and a
        ' purchase carrying 5 gives -5, so adding the two rows yields the net owed. GROUP_CONCAT
        ' DISTINCT lists each tax rate used once. {2} follows each WHERE, so it must be text that
        ' can legally follow a WHERE condition, such as a GROUP BY.
        SQLQuery = "'Vente' AS DescFR, 
'Sale' AS DescEN,
SUM(IF(NOT GO.Tps AND NOT GO.Tvq,GO.Amount,0)) AS Montant, 
SUM(IF(GO.Tps,GT.`TPS`,0)) AS TaxeFed, 
SUM(IF(GO.Tvq,GT.`TVQ`,0)) AS TaxeProv, 
SUM(GO.Amount) AS Total, 
1 AS NeeToBeBold, 
SUM(IF(GO.Tps,GT.`TPS`,0)) AS TaxeFedSigne, 
SUM(IF(GO.Tvq,GT.`TVQ`,0)) AS TaxeProvSigne,
GROUP_CONCAT(DISTINCT IF(GO.Tps,TauxTaxeUsed,NULL)) as TauxTPS,
GROUP_CONCAT(DISTINCT IF(GO.Tvq,TauxTaxeUsed,NULL)) as TauxTVQ, 
MIN(GT.PKGLTransaction) AS PKGLTransaction,
GO.PourEntityName
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
JOIN (SELECT FKGLTransaction, Amount, Tps, Tvq, TauxTaxeUsed, PourEntityName FROM GLOperation 
WHERE FKCodeDestination = 0
AND {0}) AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GI.`FKInvoiceType` = 1 AND GT.`Montant` <> 0 AND GT.`Taxable` AND {1}
{2}
UNION ALL
SELECT 
'Achat' AS DescFR, 
'Purchase' as DescEN, 
SUM(IF(NOT GO.Tps AND NOT GO.Tvq,GO.Amount,0)) AS Montant, 
SUM(IF(GO.Tps,GT.`TPS`,0)) AS TaxeFed, 
SUM(IF(GO.Tvq,GT.`TVQ`,0)) AS TaxeProv, 
SUM(GO.Amount) AS Total, 1 AS NeeToBeBold, 
SUM(IF(GO.Tps,GT.`TPS` * -1,0)) AS TaxeFedSigne, 
SUM(IF(GO.Tvq,GT.`TVQ` * -1,0)) AS TaxeProvSigne,
GROUP_CONCAT(DISTINCT IF(GO.Tps,TauxTaxeUsed,NULL)) as TauxTPS,
GROUP_CONCAT(DISTINCT IF(GO.Tvq,TauxTaxeUsed,NULL)) as TauxTVQ, 
MIN(GT.PKGLTransaction) AS PKGLTransaction,
GO.PourEntityName
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
JOIN (SELECT FKGLTransaction, Amount, Tps, Tvq, TauxTaxeUsed, PourEntityName FROM GLOperation 
WHERE FKCodeSource = 0
AND {0}) AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GI.`FKInvoiceType` = 2 AND GT.`Montant` <> 0 AND GT.`Taxable` AND {1}
{2}"
        ' The FooterSum selector marks texts that compute the footer of a report, as opposed to
        ' its body.
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.FooterSum)

        Table = "BilanReport1"
        ' Balance-sheet footer. This is a complete SELECT that returns one summed value. It covers
        ' active codes of type 2 in management unit {1} whose Code lies strictly between 4000 and
        ' 6000. Destination amounts are negated, as in the BilanReport1 body. An inner JOIN is
        ' used here rather than a LEFT JOIN, so codes without operations add nothing.
        SQLQuery = "SELECT SUM(GO.Amount)
FROM GLCode AS GC 
JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount  AS Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeSource,0) <> 0
AND {0}
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, (Amount * -1), DateOperation, DateEffective, DatePeriode
FROM GLOperation
WHERE IFNULL(FKCodeDestination,0) <> 0
AND {0}
)AS GO
  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`
WHERE GC.`Active` AND GC.`FKTypeCode` = 2
AND GC.`FKGLGestion` = {1}
AND GC.`Code` > 4000 AND GC.code < 6000;"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.FooterSum)
        Table = "Taxes"
        ' Same per-tax totals as TaxeDetail, minus the trailing {2} clause. It is registered as
        ' the Taxes footer.
        SQLQuery = "'Vente' AS DescFR, 
'Sale' AS DescEN,
SUM(IF(NOT GO.Tps AND NOT GO.Tvq,GO.Amount,0)) AS Montant, 
SUM(IF(GO.Tps,GT.`TPS`,0)) AS TaxeFed, 
SUM(IF(GO.Tvq,GT.`TVQ`,0)) AS TaxeProv, 
SUM(GO.Amount) AS Total, 
1 AS NeeToBeBold, 
SUM(IF(GO.Tps,GT.`TPS`,0)) AS TaxeFedSigne, 
SUM(IF(GO.Tvq,GT.`TVQ`,0)) AS TaxeProvSigne,
GROUP_CONCAT(DISTINCT IF(GO.Tps,TauxTaxeUsed,NULL)) as TauxTPS,
GROUP_CONCAT(DISTINCT IF(GO.Tvq,TauxTaxeUsed,NULL)) as TauxTVQ, 
MIN(GT.PKGLTransaction) AS PKGLTransaction,
GO.PourEntityName
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
JOIN (SELECT FKGLTransaction, Amount, Tps, Tvq, TauxTaxeUsed, PourEntityName FROM GLOperation 
WHERE FKCodeDestination = 0
AND {0}) AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GI.`FKInvoiceType` = 1 AND GT.`Montant` <> 0 AND GT.`Taxable` AND {1}
UNION ALL
SELECT 
'Achat' AS DescFR, 
'Purchase' as DescEN, 
SUM(IF(NOT GO.Tps AND NOT GO.Tvq,GO.Amount,0)) AS Montant, 
SUM(IF(GO.Tps,GT.`TPS`,0)) AS TaxeFed, 
SUM(IF(GO.Tvq,GT.`TVQ`,0)) AS TaxeProv, 
SUM(GO.Amount) AS Total, 1 AS NeeToBeBold, 
SUM(IF(GO.Tps,GT.`TPS` * -1,0)) AS TaxeFedSigne, 
SUM(IF(GO.Tvq,GT.`TVQ` * -1,0)) AS TaxeProvSigne,
GROUP_CONCAT(DISTINCT IF(GO.Tps,TauxTaxeUsed,NULL)) as TauxTPS,
GROUP_CONCAT(DISTINCT IF(GO.Tvq,TauxTaxeUsed,NULL)) as TauxTVQ, 
MIN(GT.PKGLTransaction) AS PKGLTransaction,
GO.PourEntityName
FROM GLInvoice AS GI
JOIN GLTransaction AS GT
ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
JOIN (SELECT FKGLTransaction, Amount, Tps, Tvq, TauxTaxeUsed, PourEntityName FROM GLOperation 
WHERE FKCodeSource = 0
AND {0}) AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GI.`FKInvoiceType` = 2 AND GT.`Montant` <> 0 AND GT.`Taxable` AND {1}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.FooterSum)
        Table = "BilanReport1"
        ' Balance-sheet column list. Rows of type 1, 3 or 5 get NULL amounts and the bold flag.
        ' Other rows put their sum in AmountST when IncludeInSousTotal is set, and in Amount
        ' otherwise. Codes below 2000 have their sign flipped: a sum of 250 on code 1500 shows
        ' -250. IFNULL turns a code with no operations into 0. The name is prefixed with
        ' DeepPrequel and cut to 30 characters.
        SQLQuery = "GC.`Code`, 
CAST(CONCAT(DeepPrequel,NAME) AS CHAR(30)) AS NAME,
IF(NOT FKTypeCode IN (1,3,5),IF(IncludeInSousTotal,IF(`Code` < 2000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS AmountST,
IF(NOT FKTypeCode IN (1,3,5),IF(NOT IncludeInSousTotal,IF(`Code` < 2000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS Amount,
FKTypeCode, 
SousTotalDe, 
SousTotalA, 
BenificeNonRep, 
BenificeExp, 
IncludeInSousTotal,
(FKTypeCode IN (1,3,5)) AS NeeToBeBold"
        ' SelectColumns marks a text that is the column list of a report's SELECT.
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.SelectColumns)

        Table = "payable_producteur"
        ' Producer payable columns. TauxResultant is the company rate times the producer share
        ' times the paid share: 15 * (60/100) * (50/100) = 4.5, rounded to 3 places. When
        ' Ci.HisCIME is true, Commission takes MontantComiProd times the paid share. Otherwise the
        ' base is MontantComiComp when it equals the rate, else MontantBrut * rate / 100; that
        ' base is then scaled by both shares. For example, 1000 gross gives 1000 * 0.15 * 0.6 *
        ' 0.5 = 45. Hon takes the first of Hon1 to Hon3 whose type is 2. Recevable is 0 for
        ' TypePol 'D'.
        SQLQuery = "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.SelectColumns)
        Table = "payable_producteur"
        ' Footer row for the same report. Text columns are blanked, and each money expression from
        ' the body is wrapped in SUM, so the totals follow the same per-row rules as the body.
        SQLQuery = "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(O.TauxComiComp = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.FooterSum)
        Table = "DetailsEmp"
        ' Second DetailsEmp text. It matches the first except for the GROUP BY on FKPourEntity in
        ' the header branch, which gives one header per employer. It uses the same table name and
        ' selector as the earlier call.
        SQLQuery = "GLOperation AS GO
JOIN GLTransaction AS GT 
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
JOIN GLEmployer AS GE
  ON GE.`PKGLEmployer` = GO.`FKPourEntity`
WHERE {0}
GROUP BY GO.`FKPourEntity`
UNION ALL
SELECT 
GO.FKPourEntity,
GO.DateEffective,
DateDlk(GO.DateEffective,0) AS DisplayDateFR,
DateDlk(GO.DateEffective,1) AS DisplayDateEN,
GO.NoCheque,
SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
0 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)


        Table = "ConcilliationBancaire"
        ' Bank reconciliation columns. Amount is positive on the destination side and negated on
        ' the source side: 100 leaving the bank code shows -100. PKGLOperation is listed twice.
        SQLQuery = "GT.PKGLTransaction,
GO.PKGLOperation,
GT.Source,
GT.Remarque,
GO.PKGLOperation,
GO.PourEntityName,
GC.Name,
GO.Amount * IF(GO.FKCodeSource = 0,1,-1) AS Amount,
GO.DatePeriode,
GO.DateEffective,
GO.HisConsolidated,
GO.ConsolidatedDate"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.SelectColumns)
        Table = "ConcilliationBancaire"
        ' The code is taken from whichever side is set. Consolidated operations are kept only when
        ' {1} is true; unconsolidated ones always are. Only operations before date {2} in
        ' management unit {3} are included, which gives the items outstanding as of that date.
        SQLQuery = "FROM
  GLTransaction AS GT
  JOIN GLOperation AS GO
    ON GO.FKGLTransaction = GT.PKGLTransaction 
  JOIN GLCode AS GC
    ON GC.PKGLCode = IF(GO.FKCodeSource <> 0,GO.FKCodeSource,GO.FKCOdeDestination)
WHERE GC.PKGLCode = {0} AND ((GO.HisConsolidated AND {1}) OR NOT GO.HisConsolidated)
AND GO.DateOperation < '{2}'
AND GC.FKGLGestion = {3}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.Tables)
        Table = "ConcilliationBancaire"
        ' Consolidated balance before date {0} for code {1} and unit {2}. It uses the same sign
        ' rule as the Amount column. IFNULL returns 0 when no consolidated operation matches,
        ' instead of NULL.
        SQLQuery = "SELECT IFNULL(SUM(IF(FKCodeSource = 0,Amount,Amount*-1)),0)
FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.PKGLCode = IF(GO.FKCodeSource <> 0,GO.FKCodeSource,GO.FKCOdeDestination)
WHERE GO.HisConsolidated
AND DateOperation < '{0}'
AND GC.PKGLCode = {1}
AND GC.FKGLGestion = {2}"
        UpdateRapportTable.UpdateTable(Table, SQLQuery, UpdateRapportCol.FooterSum)
    End Sub

#End Region
End Module
