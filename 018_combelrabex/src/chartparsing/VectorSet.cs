/*
 * Array whose push skips any element it already contains, judged by the elements' equality.
 */
namespace com.belrabex.chartparsing {

    public class VectorSet<T> : com.belrabex.std.Array<T> {

        public VectorSet() : base() {
        }

        public override void push(T obj) {
            if (contains(obj)) return;
            base.push(obj);
        }
    }
}
