/*
 * Reply to the state call: whether the account and the vehicle already exist.
 */
namespace GarvoTo.Responses
{
    public class StateResponse
    {
        public bool accountExists;

        public bool vehicleExists;
    }
}
