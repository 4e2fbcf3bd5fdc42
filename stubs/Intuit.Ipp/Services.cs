// Stand-in for the service side of the QuickBooks Online SDK (Intuit.Ipp), written from the calls in
// GarroNex.PlugIn.QBOI: context, OAuth 2 validator and token client, data and query services and the
// SDK's exceptions. Nothing goes over the network; every call is answered by the realm's in-memory
// company (Company.cs).
using System.Collections.ObjectModel;
using System.Threading.Tasks;

namespace Intuit.Ipp.Core
{
    public enum IntuitServicesType { QBO }

    public class ServiceContext
    {
        public ServiceContext(string realmId, IntuitServicesType serviceType, Intuit.Ipp.Security.IRequestValidator requestValidator)
        {
            RealmId = realmId;
            ServiceType = serviceType;
            RequestValidator = requestValidator;
            IppConfiguration = new IppConfiguration();
        }

        public string RealmId { get; private set; }
        public IntuitServicesType ServiceType { get; private set; }
        public Intuit.Ipp.Security.IRequestValidator RequestValidator { get; private set; }
        public IppConfiguration IppConfiguration { get; private set; }
    }

    public class IppConfiguration
    {
        public BaseUrl BaseUrl { get; } = new BaseUrl();
        public MinorVersion MinorVersion { get; } = new MinorVersion();
    }

    /// <summary>Kept for the caller's settings only; the stand-in sends nothing.</summary>
    public class BaseUrl { public string Qbo { get; set; } }
    public class MinorVersion { public string Qbo { get; set; } }
}

namespace Intuit.Ipp.Security
{
    public interface IRequestValidator { }

    public class OAuth2RequestValidator : IRequestValidator
    {
        public OAuth2RequestValidator(string accessToken) { AccessToken = accessToken; }
        public string AccessToken { get; set; }
    }
}

namespace Intuit.Ipp.OAuth2PlatformClient
{
    public class TokenResponse
    {
        public bool IsError { get; set; }
        public string Error { get; set; }
        public string AccessToken { get; set; }
        public string RefreshToken { get; set; }
        public long AccessTokenExpiresIn { get; set; }
        public long RefreshTokenExpiresIn { get; set; }
    }

    /// <summary>Token client; with no server to ask, a refresh token is honoured locally and a new
    /// access token is issued for it (an empty one is refused as invalid_grant).</summary>
    public class OAuth2Client
    {
        public OAuth2Client(string clientID, string clientSecret, string redirectURI, string environment)
        {
            ClientID = clientID;
            ClientSecret = clientSecret;
            RedirectURI = redirectURI;
            Environment = environment;
        }

        public string ClientID { get; private set; }
        public string ClientSecret { get; private set; }
        public string RedirectURI { get; private set; }
        public string Environment { get; private set; }

        public Task<TokenResponse> RefreshTokenAsync(string refreshToken)
        {
            if (string.IsNullOrEmpty(refreshToken))
                return Task.FromResult(new TokenResponse { IsError = true, Error = "invalid_grant" });
            return Task.FromResult(new TokenResponse
            {
                AccessToken = System.Guid.NewGuid().ToString("N"),
                RefreshToken = refreshToken,
                AccessTokenExpiresIn = 3600,
                RefreshTokenExpiresIn = 8726400
            });
        }
    }
}

namespace Intuit.Ipp.Exception
{
    public class IdsException : System.Exception
    {
        public IdsException() { }
        public IdsException(string message) : base(message) { }
        public IdsException(string message, System.Exception innerException) : base(message, innerException) { }
        public IdsException(string message, string errorCode, string source) : base(message)
        {
            ErrorCode = errorCode;
            Source = source;
        }
        public string ErrorCode { get; private set; }
    }

    /// <summary>The request was refused by the company's rules (duplicate name, stale SyncToken, missing reference …).</summary>
    public class ValidationException : IdsException
    {
        public ValidationException(string message, string errorCode) : base(message, errorCode, "Intuit.Ipp") { }
    }

    /// <summary>No access token was given (HTTP 401 at the real service).</summary>
    public class InvalidTokenException : IdsException
    {
        public InvalidTokenException(string message) : base(message, "401", "Intuit.Ipp") { }
    }
}

namespace Intuit.Ipp.DataService
{
    using Intuit.Ipp.Core;
    using Intuit.Ipp.Data;

    public class DataService
    {
        private readonly ServiceContext context;

        public DataService(ServiceContext serviceContext) { context = serviceContext; }

        public T Add<T>(T entity) where T : IntuitEntity { return Company.For(context).Add(entity); }
        public T Update<T>(T entity) where T : IntuitEntity { return Company.For(context).Update(entity); }
        public T Delete<T>(T entity) where T : IntuitEntity { return Company.For(context).Delete(entity); }
        public T FindById<T>(T entity) where T : IntuitEntity { return Company.For(context).FindById(entity); }

        public ReadOnlyCollection<T> FindAll<T>(T entity, int startPosition = 1, int maxResults = 100) where T : IntuitEntity
        {
            return Company.For(context).Query<T>("SELECT * FROM " + typeof(T).Name + " STARTPOSITION " + startPosition + " MAXRESULTS " + maxResults);
        }
    }
}

namespace Intuit.Ipp.QueryFilter
{
    using Intuit.Ipp.Core;
    using Intuit.Ipp.Data;

    public enum QueryOperationType { query }

    public class QueryService<T> where T : IntuitEntity
    {
        private readonly ServiceContext context;

        public QueryService(ServiceContext serviceContext) { context = serviceContext; }

        /// <summary>Reads the IDS query and answers it from the realm's records.</summary>
        public ReadOnlyCollection<T> ExecuteIdsQuery(string idsQuery, QueryOperationType queryOperationType = QueryOperationType.query)
        {
            return Company.For(context).Query<T>(idsQuery);
        }
    }
}
