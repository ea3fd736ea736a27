/*
 * Caches one token per TokenType and renews it through a fetch delegate registered with
 * SetTokenMethod, which must be called for a type before GetToken asks for it.
 */
using System;
using System.Collections.Generic;

namespace Portal2.Tokens
{   
    public class TokenService : ITokenService
    {
        private Dictionary<TokenType, TokenItem> tokens = new Dictionary<TokenType, TokenItem>();
        private Dictionary<TokenType, Func<TokenItem>> tokenFetcher = new Dictionary<TokenType, Func<TokenItem>>();
        private object tokenLock = new object();

        /// <summary>
        /// Replaces any delegate already registered for the type; a cached token stays until it
        /// nears expiry.
        /// </summary>
        public void SetTokenMethod(TokenType type, Func<TokenItem> renewToken)
        {
            if (tokenFetcher.ContainsKey(type))
                tokenFetcher[type] = renewToken;
            else
                tokenFetcher.Add(type, renewToken);
        }

        public string GetToken(TokenType type)
        {
            lock (tokenLock)
            {
                if (!tokenFetcher.ContainsKey(type))
                    throw new Exception(string.Format("Cannot retrieve a token {0} before the token method has been set", type));

                // If the token is within 2 minutes of expiration, refresh it.
                if (tokens.ContainsKey(type) && tokens[type].Expiration.ToLocalTime() < DateTime.Now.AddMinutes(2))
                    tokens.Remove(type);

                // Example: a token expiring at 10:01, read at 9:59:30, is dropped because 10:01 <
                // 10:01:30, then refetched here.
                if (!tokens.ContainsKey(type))
                {
                    TokenItem token = tokenFetcher[type].Invoke();
                    // A null fetch result returns an empty string and caches nothing, so the next
                    // call tries the fetcher again.
                    if (token == null)
                        return string.Empty;
                    tokens.Add(type, token);
                }

                return tokens[type].Token;
            }
        }
    }
}
