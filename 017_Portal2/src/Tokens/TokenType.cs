namespace Portal2.Tokens
{
    /// <summary>
    /// The kinds of token TokenService caches; API is the firm's bearer token from its API key.
    /// </summary>
    public enum TokenType
    {
        API
    }
}
