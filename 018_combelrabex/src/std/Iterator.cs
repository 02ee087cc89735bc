/*
 * Look-ahead wrapper over an IEnumerator that buffers one element, so hasNext answers without
 * moving the enumerator.
 */
using System.Collections.Generic;

namespace com.belrabex.std {
	public class Iterator<T> {
		private IEnumerator<T> _enumerator;
		private T _current;
		
		/// <summary>
		/// Shares the other iterator's enumerator, so advancing either moves the common position,
		/// while each keeps its own buffered element.
		/// </summary>
		public Iterator(Iterator<T> iterator) {
			_enumerator = iterator._enumerator;
			_isNext = iterator._isNext;
			_current = iterator._current;
				
		}		
		
		private bool _isNext = false;
		public Iterator(IEnumerator<T> enumerator) {
			_enumerator = enumerator;
			_isNext = _enumerator.MoveNext();
			_current = _enumerator.Current;
		}

		public bool hasNext() {
			return _isNext;
		}

		/// <summary>
		/// Returns the buffered element, then buffers the following one and updates hasNext.
		/// </summary>
		public T next() {
			T curr = _current;
			_isNext = _enumerator.MoveNext();
			_current = _enumerator.Current;
			return curr;
		}
	}
}
