/*
 * Presents a collection of TTarget as a live collection of TProxy. Reads convert each source item
 * with format on demand. Add, Contains and Remove convert their argument back with parse before
 * acting on the source. No converted copy is kept, so Count and IsReadOnly come straight from the
 * source.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace cytelor.Proxy
{
	public class ProxyCollection<TProxy, TTarget> : ICollection<TProxy>
	{
		private readonly ICollection<TTarget> source;
		private readonly Func<TTarget, TProxy> format;
		private readonly Func<TProxy, TTarget> parse;

		public ProxyCollection(ICollection<TTarget> source, Func<TTarget, TProxy> format, Func<TProxy, TTarget> parse)
		{
			this.source = source;
			this.format = format;
			this.parse = parse;
		}

		public void Add(TProxy item)
		{
			source.Add(parse(item));
		}

		public void Clear()
		{
			source.Clear();
		}

		public bool Contains(TProxy item)
		{
			// Contains and Remove depend on the source's equality for the parsed item, so they
			// succeed only when parse yields an item equal to the stored one.
			return source.Contains(parse(item));
		}

		public void CopyTo(TProxy[] array, int arrayIndex)
		{
			// Fills the array from the formatted enumeration; an array too short from arrayIndex
			// throws partway through.
			foreach(TProxy item in this) array[arrayIndex++] = item;
		}

		public int Count
		{
			get { return source.Count; }
		}

		public bool IsReadOnly
		{
			get { return source.IsReadOnly; }
		}

		public bool Remove(TProxy item)
		{
			return source.Remove(parse(item));
		}

		public IEnumerator<TProxy> GetEnumerator()
		{
			return Get().GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		private IEnumerable<TProxy> Get()
		{
			foreach(TTarget item in source) yield return format(item);
		}
	}
}
