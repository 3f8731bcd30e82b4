/*
 * JSON request body for the history lookup; Post fills productDataId and locationId from Setup.
 */
namespace VelvafenServiceHistoryCheck.Responses
{
    public class VelvafenRequest
    {
        public long requestTime { get; set; }
        public string vin { get; set; }
        public string productDataId { get; set; }
        public string locationId { get; set; }
    }
}
