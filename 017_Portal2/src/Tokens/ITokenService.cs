using System;

namespace Portal2.Tokens
{
    public interface ITokenService
    {
        void SetTokenMethod(TokenType type, Func<TokenItem> renewToken);
        string GetToken(TokenType type);
    }
}
