/*
 * A Dictionary subclass whose AddToCollection, IsInCollection, RemoveFromCollection and
 * ListCollection all take one private lock; the inherited Dictionary members, including Add,
 * Remove and the indexer, do not take it. AddToCollection calls the other locked methods while
 * holding the lock, which works because a C# lock can be re-entered by the thread that holds it.
 * Identifier is only stored here.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace AlroLor.Module
{
    public class ThreadSafeDictionary<Key, Value> : System.Collections.Generic.Dictionary<Key, Value>
    {
        private Object lockObject;

        public Guid Identifier { get; set; }
        public int MaxItems { get; set; }

        /// <summary>
        /// Chains to the other constructor so that the lock and MaxItems are always set.
        /// </summary>
        public ThreadSafeDictionary() : this(Guid.Empty)
        {
        }

        public ThreadSafeDictionary(Guid identifier)
        {
            this.lockObject = new Object();
            this.Identifier = identifier;
            // The default cap can be changed later; lowering it below Count removes no entries, it
            // only blocks new keys.
            this.MaxItems = 1000000;
        }

        public void AddToCollection(Key key, Value value)
        {
            lock (lockObject)
            {
                // Holds at most MaxItems entries; further adds of new keys are silently dropped,
                // while replacements of existing keys still apply.
                if (this.Count >= MaxItems && !base.ContainsKey(key))
                {
                    return;
                }

                if (!this.IsInCollection(key))
                {
                    base.Add(key, value);
                    return;
                }
                else
                {
                    // Removing and then adding has the same net effect as overwriting the value in
                    // place.
                    this.RemoveFromCollection(key);
                    base.Add(key, value);
                    return;
                }
            }
        }

        public bool IsInCollection(Key key)
        {
            lock (this.lockObject)
            {
                if (base.ContainsKey(key))
                {
                    return true;
                }
                return false;
            }
        }

        public void RemoveFromCollection(Key key)
        {
            lock (this.lockObject)
            {
                // A missing key makes this a no-op.
                if (this.IsInCollection(key))
                {
                    base.Remove(key);
                }
            }
        }

        public List<V> ListCollection<V>()
        {
            // Reads Values under the lock; Cast throws if Value cannot be cast to V.
            lock (this.lockObject)
            {
                return base.Values.Cast<V>().ToList<V>();
            }
        }

    }
}
