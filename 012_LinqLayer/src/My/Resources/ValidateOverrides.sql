/* ValidateOverrides: time card overrides as TimeCard keeps them: no null overrides, and the override hours
   follow the override dollars at the card's billable rate (0 hours at a rate of 0). */
UPDATE [dbo].[tblTimeCard] SET [OverrideDollars] = 0 WHERE [OverrideDollars] IS NULL
UPDATE [dbo].[tblTimeCard] SET [OverrideHrs] = CASE WHEN ISNULL([fldTimeCardBillableRate], 0) = 0 THEN 0 ELSE [OverrideDollars] / [fldTimeCardBillableRate] END
    WHERE [OverrideDollars] <> 0 OR [OverrideHrs] IS NULL
