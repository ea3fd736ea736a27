/*
 * Dictionary subclass whose AddToCollection, IsInCollection and RemoveFromCollection serialize on
 * a private lock. Adds replace an existing key and stop once Count passes MaxItems; ListCollection
 * casts the current values to a requested type.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace CustomReportsAutomation.Module
{
    public class ThreadSafeDictionary<Key, Value> : Dictionary<Key, Value>
    {
        private object lockObject;
        public Guid Identifier { get; set; }
        public Int32 MaxItems { get; set; }

        public ThreadSafeDictionary()
            : this(Guid.Empty)
        {
        }
        public ThreadSafeDictionary(Guid identifier)
        {
            lockObject = new object();
            Identifier = identifier;
            MaxItems = 1000000;
        }

        public void AddToCollection(Key key, Value value)
        {
            lock (lockObject)
            {
                // With the default MaxItems of 1000000, adds go through while Count is at most
                // 1000000; past that, both new and replacing adds are ignored without error.
                if (Count <= MaxItems)
                {
                    if (!IsInCollection(key))
                    {
                        Add(key, value);
                    }
                    else
                    {
                        // The lock is reentrant for the same thread, so calling the other locked
                        // members from inside it does not deadlock.
                        RemoveFromCollection(key);
                        Add(key, value);
                    }
                }
            }
        }

        public bool IsInCollection(Key key)
        {
            lock (lockObject)
            {
                if (ContainsKey(key))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        public void RemoveFromCollection(Key key)
        {
            lock (lockObject)
            {
                if (IsInCollection(key))
                {
                    Remove(key);
                }
            }
        }
        public List<V> ListCollection<V>()
        {
            return this.Values.Cast<V>().Select(value => value).ToList();
        }
    }
}
