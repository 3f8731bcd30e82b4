/*
 * Request body that adds an email and a VIN to the shared ids.
 */
namespace GarvoTo.Requests
{
    public class EmailVINRequest : Request
    {

        public string email {get; set;}

        public string vin {get; set;}
    }
}
