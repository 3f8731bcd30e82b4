/*
 * Client for a sign-up service that posts JSON bodies to three endpoints under one base URL and
 * reads typed JSON replies. Setup must run first, because Post stamps the stored provider and
 * location ids onto every request and refuses to send without them. Each public call blocks on the
 * async result, and any status other than 200 or 201 becomes an exception carrying the server's
 * error text.
 */
using GarvoTo.Requests;
using GarvoTo.Response;
using GarvoTo.Responses;
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;

namespace GarvoTo
{
    public class SignUp
    {
        private const string PITCH_URL = "pitch";
        private const string STATE_URL = "state";
        private const string ENROLL_URL = "enroll";
        private string url;
        private string providerId;
        private string locationId;
        // One client for every request, so its pooled connections are reused instead of piling up.
        private static readonly HttpClient client = new HttpClient { DefaultRequestHeaders = { { "Accept", "application/json" } } };

        public void Setup(string URL, string providerId, string locationId) {
            this.url = URL;
            // A trailing slash lets endpoint names append as path segments: "x/api" becomes
            // "x/api/", so Post builds "x/api/state". An empty URL is left as is and rejected
            // later by Post.
            if (!string.IsNullOrEmpty(this.url) && !this.url.Last().Equals('/')) {
                this.url += "/";
            }
            this.providerId = providerId;
            this.locationId = locationId;
        }

        public StateResponse GetState(string Email, string VIN)
        {
            using var response = Post(new EmailVINRequest
            {
                email = Email,
                vin = VIN
            }, STATE_URL);
            return response.Content.ReadAsAsync<StateResponse>().Result;
        }

        public PitchResponse GetPitch()
        {
            // The pitch call takes no email or VIN, so both stay null and only the ids set in Post
            // are filled.
            using var response = Post<Request>(new EmailVINRequest(), PITCH_URL);
            return response.Content.ReadAsAsync<PitchResponse>().Result;
        }

        public SignupResponse Signup(string Email, string VIN)
        {
            using var response = Post(new EmailVINRequest
            {
                email = Email,
                vin = VIN
            }, ENROLL_URL);
            return response.Content.ReadAsAsync<SignupResponse>().Result;
        }

        private HttpResponseMessage Post<T>(T request, string method) where T : Request {
            // Checked on every call, since Setup may not have run or may have received empty
            // values.
            if (string.IsNullOrEmpty(url) || string.IsNullOrEmpty(locationId) || string.IsNullOrEmpty(providerId))
            {
                throw new Exception("Missing values. Please run setup method.");
            }
            request.locationId = locationId;
            request.providerId = providerId;
            // Result blocks the calling thread until the reply arrives.
            HttpResponseMessage response = client.PostAsJsonAsync(this.url + method, request).Result;
            if (response.StatusCode != HttpStatusCode.OK && response.StatusCode != HttpStatusCode.Created)
            {
                // The error field of the parsed body becomes the message of a plain Exception.
                throw new Exception(response.Content.ReadAsAsync<ErrorResponse>().Result.error);
            }
            // Callers dispose this through their using declarations after reading the content.
            return response;
        }
    }
}
