/*
 * Describes the JSON body that GetHistory deserializes: the echoed request, an optional error list
 * and the vehicle's service history. ServiceHistory turns its arrays into pipe-separated strings.
 * Display records are split into non-recall and recall lists, each sorted newest first by parsed
 * date. Service categories are sorted by name. Each flattening property returns an empty array
 * when its source array is null, and Errors gives an empty string rather than null.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace VelvafenServiceHistoryCheck.Responses
{
    public class ErrorMessages
    {
        public Error[] errors { get; set; }
        /// <summary>
        /// Builds one "code: message" line per error, each ending in a newline, so the result
        /// carries a trailing break; a null errors array gives an empty string.
        /// </summary>
        public override string ToString()
        {
            string ret = string.Empty;

            if (errors != null)
            {
                foreach (Error err in errors)
                {
                    ret += err.ToString() + Environment.NewLine;
                }
            }

            return ret;
        }
    }
    public class Error
    {
        public string code { get; set; }
        public string message { get; set; }

        public override string ToString()
        {
            return string.Format("{0}: {1}", code, message);
        }
    }
    public class ServiceCategory
    {
        public string serviceName { get; set; }
        public string dateOfLastService { get; set; }
        public string odometerOfLastService { get; set; }

        public override string ToString()
        {
            // Date and odometer come before the name, e.g. "2020-01-05|45000|Oil change".
            return string.Format("{0}|{1}|{2}", dateOfLastService, odometerOfLastService, serviceName);
        }
    }
    public class DisplayRecord
    {
        public string displayDate { get; set; }
        public string[] text { get; set; }
        public string type { get; set; }
        public string odometer { get; set; }

        public override string ToString()
        {
            // The text lines stay on separate lines, so one record's string can span several
            // lines.
            string formattedText = string.Join(Environment.NewLine, text);

            return string.Format("{0}|{1}|{2}|{3}", displayDate, odometer, formattedText, type);
        }
    }
    public class ServiceHistory
    {
        public string vin { get; set; }
        public string make { get; set; }
        public string model { get; set; }
        public string year { get; set; }
        public string bodyTypeDescription { get; set; }
        public string engineInformation { get; set; }
        public string driveline { get; set; }

        public ServiceCategory[] serviceCategories { get; set; }
        public DisplayRecord[] displayRecords { get; set; }

        public string[] DisplayRecordsFlat
        {
            get
            {
                List<string> ret = new List<string>();

                // Keeps every type except the exact, case-sensitive "recall" and sorts newest
                // first; a displayDate that fails to parse becomes DateTime.MinValue and so sorts
                // last.
                if (displayRecords != null)
                    foreach (DisplayRecord dr in displayRecords.Where(f => !f.type.Equals("recall")).OrderByDescending(f => f.displayDate.ToDate()))
                    {
                        ret.Add(dr.ToString());
                    }

                return ret.ToArray();
            }
        }
        public string[] RecallRecordsFlat
        {
            get
            {
                List<string> ret = new List<string>();

                // Mirrors DisplayRecordsFlat but keeps only records whose type is exactly
                // "recall", still newest first.
                if (displayRecords != null)
                    foreach (DisplayRecord dr in displayRecords.Where(f => f.type.Equals("recall")).OrderByDescending(f => f.displayDate.ToDate()))
                    {
                        ret.Add(dr.ToString());
                    }

                return ret.ToArray();
            }
        }
        public string[] ServiceCategoryFlat
        {
            get
            {
                List<string> ret = new List<string>();

                // Sorted by serviceName with the default string comparer, not by date like the
                // display records.
                if (serviceCategories != null)
                foreach (ServiceCategory sc in serviceCategories.OrderBy(f=>f.serviceName))
                {
                    ret.Add(sc.ToString());
                }

                return ret.ToArray();
            }
        }
    }
    public class VelvafenResponse
    {
        public VelvafenRequest velvafenRequest { get; set; }
        public ErrorMessages errorMessages { get; set; }
        public ServiceHistory serviceHistory { get; set; }
        public string Errors
        {
            get
            {
                // A missing errorMessages object yields an empty string rather than null.
                if (errorMessages == null) return string.Empty;
                return errorMessages.ToString();
            }
        }
    }
}
