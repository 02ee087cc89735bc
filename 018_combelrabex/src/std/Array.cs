/*
 * Generic list wrapper over List<T> with JavaScript-style lowercase methods and a few .NET-style
 * aliases. push is virtual, so a subclass such as VectorSet can filter additions, and the array
 * constructor adds through push. pop and peek read the last element, so on an empty array they
 * fail as List indexing does.
 */
namespace com.belrabex.std {
	public class Array<T> {

		public Array() {}

		public Array(T[] elements) {
			for (int i = 0; i < elements.Length; i++) {
				push(elements[i]);
			}
		}
		public void Insert(int i, T e) {
			insert(i, e);
		}
		public void insert(int i, T e) {
			_container.Insert(i, e);
		}
		/// <summary>
		/// Removes len elements starting at i and returns them in their original order; each
		/// removal shifts the next element into slot i.
		/// </summary>
		public Array<T> splice(int i, int len) {
			Array<T> result = new Array<T>();
			for (int j = 0; j < len; j++) {
				result._container.Insert(j, _container[i]);
				_container.RemoveAt(i);
			}
			return result;
		}
		public int Length {
			get { return getLength(); }
		}
		public int length {
			get { return getLength(); }
		}
		public int getLength() {
			return _container.Count;
		}
		public T this[int i] {
			get { return _container[i]; }
			set {
				// Setting an index past the end appends the value rather than placing it at that
				// index.
				if (i > _container.Count - 1) _container.Add(value);
				else _container[i] = value;
			}
		}
		public T get(int i) {
			return _container[i];
		}
		public void set(int i, T e) {
			_container[i] = e;
		}
		/// <summary>
		/// Shallow copy: new list, same element references.
		/// </summary>
		public Array<T> clone() {
			Array<T> result = new Array<T>();
			result._container.AddRange(_container);
			return result;
		}
		public Array<T> concat(Array<T> a) {
			// Returns a new array and leaves both inputs untouched.
			Array<T> b = clone();
			b._container.AddRange(a._container);
			return b;
		}
		public virtual void push(T e) {
			_container.Add(e);
		}
		public T pop() {
			T o = _container[_container.Count - 1];
			_container.RemoveAt(_container.Count - 1);
			return o;
		}
		public Iterator<T> iterator() {
			return new Iterator<T>(_container.GetEnumerator());
		}
		public void copyInto(T[] a) {
			_container.CopyTo(a);
		}
		public bool isEmpty() {
			return _container.Count == 0;
		}
		public T peek() {
			return _container[_container.Count - 1];
		}
		public int indexOf(T o) {
			return _container.IndexOf(o);
		}
		public void addAll(Array<T> a) {
			_container.AddRange(a._container);
		}
		public bool contains(T a) {
			return _container.Contains(a);
		}
		public void clear() {
			_container.Clear();
		}
		public T remove(int i) {
			T o = _container[i];
			_container.RemoveAt(i);
			return o;
		}
		/// <summary>
		/// Removes only the first element equal to t and reports whether one was found.
		/// </summary>
		public bool remove(T t) {
			for (int n = length, i = 0; i < n; i++) {
				if (get(i).Equals(t)) {
					remove(i);
					return true;
				}
			}
			return false;
		}
		private System.Collections.Generic.List<T> _container = new System.Collections.Generic.List<T>();
	}
}
