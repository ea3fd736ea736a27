/* Aging: each contact's open balance as of @end in four buckets by invoice age (p1 0-30 days, p2 31-60,
   p3 61-90, p4 over 90). An invoice's balance is its amount and finance charge less the payments applied
   to it by @end; invoices {0} are left out. With @ret = '1' a payment's unapplied part (a credit) counts
   against the current bucket. The caller may add " where <filter>" over fldContactID. */
DECLARE @aging TABLE (fldContactID int, p1 float, p2 float, p3 float, p4 float)
INSERT INTO @aging (fldContactID, p1, p2, p3, p4)
SELECT fldContactID, p1, p2, p3, p4 FROM (
    SELECT b.fldContactID,
        SUM(CASE WHEN b.days <= 30 THEN b.balance ELSE 0 END) AS p1,
        SUM(CASE WHEN b.days BETWEEN 31 AND 60 THEN b.balance ELSE 0 END) AS p2,
        SUM(CASE WHEN b.days BETWEEN 61 AND 90 THEN b.balance ELSE 0 END) AS p3,
        SUM(CASE WHEN b.days > 90 THEN b.balance ELSE 0 END) AS p4
    FROM (
        SELECT i.fldInvoiceContactID AS fldContactID, DATEDIFF(day, i.fldInvoiceDate, @end) AS days,
            ISNULL(i.fldInvoiceAmount, 0) + ISNULL(i.fldFinanceChargeAmount, 0)
            - ISNULL((SELECT SUM(pi.fldPIAmount) FROM tblPaymentInvoice pi WHERE pi.fldPIInvoiceID = i.fldInvoiceID AND pi.fldPIDate <= @end), 0) AS balance
        FROM tblInvoice i
        WHERE i.fldInvoiceStatusID IN (3, 4, 5) AND i.fldInvoiceDate <= @end AND i.fldInvoiceID NOT IN ({0})
        UNION ALL
        SELECT p.fldPaymentContactID, 0,
            ISNULL((SELECT SUM(pi.fldPIAmount) FROM tblPaymentInvoice pi WHERE pi.fldPIPaymentID = p.fldPaymentID AND pi.fldPIDate <= @end), 0) - ISNULL(p.fldPaymentAmount, 0)
        FROM tblPayment p
        WHERE @ret = '1' AND p.fldPaymentDate <= @end
    ) AS b
    GROUP BY b.fldContactID
) AS aging
