/*
 * Base request body; Post in SignUp overwrites both ids before every send.
 */
namespace GarvoTo.Requests
{
    public class Request
    {
        public string providerId { get; set; }

        public string locationId { get; set; }
    }
}
