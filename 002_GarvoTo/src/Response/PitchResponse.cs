/*
 * Pitch reply from the pitch endpoint: intro text, bullet lines, then outro text.
 */
namespace GarvoTo.Response
{
    public class PitchResponse
    {
        public class Message
        {
            public string intro;
            public string outro;
            public string[] bullets;
        }

        public Message message { get; set; }
    }
}
