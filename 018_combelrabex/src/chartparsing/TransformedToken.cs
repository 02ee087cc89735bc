/*
 * Holds an output token object together with the start and end positions of the parent span it
 * covers.
 */
namespace com.belrabex.chartparsing {

    public class TransformedToken {
        public object token;
        public long start, end;

        public TransformedToken(object token, long start, long end) {
            this.token = token;
            this.start = start;
            this.end = end;
        }
    }
}
