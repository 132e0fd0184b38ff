/*
 * Carries a token response; only Access_Token is read, by the Office 365 route.
 */
namespace Evdavia.NET.PublishingEngine
{
    class AccessTokenClass
    {
        public string Token_Type { get; set; }
        public int Expires_In { get; set; }
        public int Ext_Expires_In { get; set; }
        public string Access_Token { get; set; }
    }
}
