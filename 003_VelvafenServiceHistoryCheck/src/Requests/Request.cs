namespace VelvafenServiceHistoryCheck.Requests
{
    /// <summary>
    /// Has the same fields as VelvafenRequest but without requestTime, and uses fields instead of
    /// properties.
    /// </summary>
    public class Request
    {

        public string vin;
        public string productDataId;
        public string locationId;
    }
}
