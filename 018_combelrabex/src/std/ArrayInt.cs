/*
 * Array of int that adds no members of its own.
 */
using System;
namespace com.belrabex.std
{
	public class ArrayInt: Array<int> {
		public ArrayInt () {}
	}
}
