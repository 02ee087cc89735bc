/*
 * Receives notifications when a chart node's transformation starts, after its children are
 * transformed, and when it ends.
 */
using com.belrabex.std;

namespace com.belrabex.chartparsing
{
    /**
	 * Notify node transformation.
	 */
    public interface TransformEventHandler
	{
		void startNodeTransform(ChartNode n);
		void endChildrenTransform(ChartNode n, Array<object>[] childrenTransformation);
		void endNodeTransform(ChartNode n, Array<object> transformation);
	}
}
