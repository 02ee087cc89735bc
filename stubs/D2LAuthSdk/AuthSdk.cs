// Stand-in for D2L.Extensibility.AuthSdk: the app context signs the callback address into the authentication URL
// (x_a app id, x_b HMAC-SHA256 of the callback under the app key, x_target callback); the LMS sends the user back to the
// callback with x_a user id, x_b user key and x_c the user key signed under the app key, which CreateUserContext checks.
using System;
using System.Security.Cryptography;
using System.Text;
using System.Web;

namespace D2L.Extensibility.AuthSdk
{
    public sealed class HostSpec
    {
        public HostSpec(string scheme, string host, int port) { Scheme = scheme; Host = host; Port = port; }
        public string Scheme { get; }
        public string Host { get; }
        public int Port { get; }
    }

    public sealed class UserContextProperties
    {
        public string UserId { get; set; }
        public string UserKey { get; set; }
    }

    public interface ID2LUserContext
    {
        UserContextProperties SaveUserContextProperties();
    }

    public interface ID2LAppContext
    {
        Uri CreateUrlForAuthentication(HostSpec authenticatingHost, Uri landingUrl);
        ID2LUserContext CreateUserContext(Uri authenticationCallbackUri, HostSpec apiHost);
    }

    public sealed class D2LAppContextFactory
    {
        public ID2LAppContext Create(string appId, string appKey) => new AppContext(appId, appKey);

        /// <summary>Base64url of HMAC-SHA256(key, data).</summary>
        public static string Sign(string key, string data)
        {
            using (var hmac = new HMACSHA256(Encoding.UTF8.GetBytes(key)))
                return Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(data))).TrimEnd('=').Replace('+', '-').Replace('/', '_');
        }

        private sealed class AppContext : ID2LAppContext
        {
            private readonly string _appId, _appKey;
            public AppContext(string appId, string appKey) { _appId = appId; _appKey = appKey; }

            public Uri CreateUrlForAuthentication(HostSpec host, Uri landingUrl)
            {
                string target = landingUrl.ToString();
                return new UriBuilder(host.Scheme, host.Host, host.Port, "/d2l/auth/api/token")
                {
                    Query = "x_a=" + Uri.EscapeDataString(_appId) + "&x_b=" + Uri.EscapeDataString(Sign(_appKey, target)) + "&x_target=" + Uri.EscapeDataString(target)
                }.Uri;
            }

            public ID2LUserContext CreateUserContext(Uri callback, HostSpec apiHost)
            {
                var query = HttpUtility.ParseQueryString(callback.Query);
                string userId = query["x_a"], userKey = query["x_b"], signature = query["x_c"];
                if (userId == null || userKey == null || signature != Sign(_appKey, userKey)) return null;
                return new UserContext(new UserContextProperties { UserId = userId, UserKey = userKey });
            }
        }

        private sealed class UserContext : ID2LUserContext
        {
            private readonly UserContextProperties _props;
            public UserContext(UserContextProperties props) { _props = props; }
            public UserContextProperties SaveUserContextProperties() => _props;
        }
    }
}
