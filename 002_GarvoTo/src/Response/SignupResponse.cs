/*
 * Enroll result: account and vehicle outcomes are reported separately, each with its own error
 * text, plus the account id.
 */
using System;

namespace GarvoTo.Response
{
    public class SignupResponse
    {
        public bool accountCreated { get; set; }

        public bool accountExists { get; set; }

        public bool vehicleCreated { get; set; }

        public String vehicleError { get; set; }

        public string accountError { get; set; }

        public string accountId { get; set; }
    }
}
