/*
 * Holds the outcome of one scan: counts for each kind of record, whether the scan completed, any
 * error and the raw data.
 */
using System;

namespace PrireRia
{
    public class ScanResults
    {
        public int ContactCount { get; set; }
        public int AppointmentCount { get; set; }
        public int TransactionCount { get; set; }
        public int TaxCount { get; set; }
        public bool Completed { get; set; }
        public Exception Error { get; set; }
        public string RawData { get; set; }

        public ScanResults() { }
    }
}
