/*
 * Internal class with only an empty constructor.
 */
using com.belrabex.std;

namespace com.belrabex.std{
	internal class NNNode {
		
		public NNNode () {
			
		}
	}
}
