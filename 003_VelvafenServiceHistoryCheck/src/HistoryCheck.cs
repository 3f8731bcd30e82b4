using VelvafenServiceHistoryCheck.Responses;
using System;
using System.Linq;
using System.Net.Http;
using System.Net;

namespace VelvafenServiceHistoryCheck
{
    public class HistoryCheck
    {
        string url;
        string productDataId;
        string locationId;
        // One client for every call, so its pooled connection is reused instead of piling up.
        static readonly HttpClient client = new HttpClient();

        public void Setup(string URL, string productDataId, string locationId)
        {
            url = URL;
            // A trailing slash is appended only when missing; an empty or null URL is left for Post
            // to report.
            if (!string.IsNullOrEmpty(url) && !url.Last().Equals('/')) url += "/";
            
            this.productDataId = productDataId;
            this.locationId = locationId;
        }
        public VelvafenResponse GetHistory(string VIN)
        {
            
           using var message = Post(new VelvafenRequest { vin = VIN });

            // If the body cannot be parsed as a VelvafenResponse, the raw body text becomes the
            // exception message.
            try
            {
                return message.Content.ReadAsAsync<VelvafenResponse>().Result;
            }
            catch(Exception)
            {
                throw new Exception(message.Content.ReadAsStringAsync().Result);
            }
        }
        HttpResponseMessage Post(VelvafenRequest request)
        {
            // Sets a process-wide setting, affecting every other connection in the application,
            // not just this client.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;

            // Post refuses to run until Setup has supplied all three values.
            if (string.IsNullOrEmpty(url) || string.IsNullOrEmpty(locationId) || string.IsNullOrEmpty(productDataId))
                throw new Exception("Missing values. Please run setup method.");

            // Setup values always overwrite whatever the caller put on the request.
            request.locationId = locationId;
            request.productDataId = productDataId;

            var response = client.PostAsJsonAsync(url, request).Result;

            // Only 200 counts as success; any other status, including other 2xx codes, throws with
            // the reason phrase.
            if (response.StatusCode == HttpStatusCode.OK)
                return response;
            else
                throw new Exception(response.ReasonPhrase);
                
        }
    }
}
