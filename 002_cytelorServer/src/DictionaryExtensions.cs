/*
 * Adds a dictionary lookup that returns the stored value for a key, or the type's default when the
 * key is absent.
 */
using System.Collections.Generic;

namespace cytelor.Server
{
    public static class DictionaryExtensions
    {
        public static TValue GetValueOrDefault<TKey, TValue>(this IDictionary<TKey, TValue> dictionary, TKey key)
        {
            TValue value = default(TValue);
            dictionary.TryGetValue(key, out value);
            return value;
        }
    }
}
