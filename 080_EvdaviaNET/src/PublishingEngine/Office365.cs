using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;

namespace Evdavia.NET.PublishingEngine
{
    /// <summary>
    /// Office 365 sign-in: the mail server setting names the directory (tenant), the user name and
    /// password are the application's client id and secret.
    /// </summary>
    static class Office365Utils
    {
        public static async Task<AccessTokenClass> GetToken(string tenant, string clientId, string clientSecret)
        {
            using (var client = new HttpClient())
            {
                var form = new FormUrlEncodedContent(new Dictionary<string, string>
                {
                    { "client_id", clientId },
                    { "client_secret", clientSecret },
                    { "scope", "https://graph.microsoft.com/.default" },
                    { "grant_type", "client_credentials" }
                });
                var response = await client.PostAsync("https://login.microsoftonline.com/" + tenant + "/oauth2/v2.0/token", form);
                response.EnsureSuccessStatusCode();
                return JsonConvert.DeserializeObject<AccessTokenClass>(await response.Content.ReadAsStringAsync());
            }
        }
    }

    /// <summary>
    /// A message sent through Microsoft Graph from the mailbox named last; addresses are lists
    /// separated by ';'.
    /// </summary>
    public class GraphMessage
    {
        private object _message;
        private string _mailbox;
        private List<object> _attachments = new List<object>();

        public GraphMessage(string subject, string body, string to, string cc, string bcc, string from, string mailbox)
        {
            _mailbox = mailbox;
            _message = new
            {
                subject,
                body = new { contentType = "HTML", content = body },
                from = Recipient(from),
                toRecipients = Recipients(to),
                ccRecipients = Recipients(cc),
                bccRecipients = Recipients(bcc),
                attachments = _attachments
            };
        }

        private static object Recipient(string address) => new { emailAddress = new { address = address.Trim() } };

        private static object[] Recipients(string addresses) =>
            (addresses ?? "").Split(';').Where(a => a.Trim().Length > 0).Select(Recipient).ToArray();

        public void AddAttachment(string path)
        {
            _attachments.Add(new Dictionary<string, object>
            {
                { "@odata.type", "#microsoft.graph.fileAttachment" },
                { "name", Path.GetFileName(path) },
                { "contentBytes", Convert.ToBase64String(File.ReadAllBytes(path)) }
            });
        }

        public async Task<bool> Send(string accessToken)
        {
            using (var client = new HttpClient())
            {
                client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", accessToken);
                var content = new StringContent(JsonConvert.SerializeObject(new { message = _message, saveToSentItems = true }), Encoding.UTF8, "application/json");
                var response = await client.PostAsync("https://graph.microsoft.com/v1.0/users/" + Uri.EscapeDataString(_mailbox) + "/sendMail", content);
                response.EnsureSuccessStatusCode();
                return true;
            }
        }
    }
}
