using System.Collections.Generic;
using com.belrabex.std;

namespace com.belrabex.std
{
	public class Hash<T> {
		private Dictionary<string, T> _container = null;

		// Default constructor
		public Hash() {
			_container = new Dictionary<string, T>();
		}
		
		// New Hash constructor for clone
		private Hash(Dictionary<string, T> prop) {
			_container = prop;
		}
		
		/// <summary>
		/// A missing key returns default(T), null for references and 0 for ints, so use exists to
		/// tell a stored default from an absent key.
		/// </summary>
		public T get(string key) {
			if(_container.ContainsKey(key) )
				return _container[key];
			else
				return default(T); 
		}

		public void set(string key, T value) {
			_container[key] = value;
		}

		public void remove(string key) {
			_container.Remove(key);
		}

		public bool exists(string key) {
			return _container.ContainsKey(key);
		}

		/// <summary>
		/// Enumerates the live key collection. Setting or removing keys while iterating makes the
		/// next advance throw.
		/// </summary>
		public Iterator<string> keys() {
			return new Iterator<string>(_container.Keys.GetEnumerator());
		}
		
		/// <summary>
		/// Shallow copy: the dictionary is new, the values are shared.
		/// </summary>
		public Hash<T> clone() {
			return new Hash<T>(new Dictionary<string, T>(_container));
		}

		public void clear() {
			_container.Clear();
		}

		/// <summary>
		/// Entries of h overwrite entries here with the same key.
		/// </summary>
		public void putAll(Hash<T> h) {
			foreach(KeyValuePair<string, T> pair in h._container) {
				_container[pair.Key] = pair.Value;
			}
		}

		public bool isEmpty() {
			return _container.Count == 0;
		}

		// Don't move to outside the class, creation of Hash requires parameter type definition
		public static Hash<string> newHash(Dictionary<string, string> props) {
			// Wraps props without copying, so changes on either side show in both.
			return new Hash<string>(props);
		}
	}
}

namespace com.belrabex.std
{
	// Non-generic form of Hash, holding any kind of value.
	public class Hash : Hash<object> {
	}
}
