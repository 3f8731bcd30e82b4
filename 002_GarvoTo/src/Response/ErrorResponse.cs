/*
 * Error body read when a post returns neither 200 nor 201.
 */
namespace GarvoTo.Response
{
    public class ErrorResponse
    {
        public string error;
    }
}
