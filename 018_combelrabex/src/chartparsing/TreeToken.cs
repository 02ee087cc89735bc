/*
 * Marks an entry in a transformation list: a numbered child reference when name is null, a named
 * reference when name is set and param is true, and a literal token when param is false. Equals
 * compares names when this token has one and parameter numbers otherwise. ToString gives the name,
 * or "$n" for a numbered reference.
 */
namespace com.belrabex.chartparsing {

    public class TreeToken {

        public string name;
        public bool param;
        public int paramNumber;

        public TreeToken(string name, bool param) {
            this.name = name;
            this.param = param;
        }

        public TreeToken(string name) {
            this.name = name;
            param = false;
        }

        public TreeToken(int n) {
            paramNumber = n;
            param = true;
        }

        public override string ToString() {
            if (name != null) return name;
            return "$" + paramNumber;
        }

        public override bool Equals(object obj) {
            if (!(obj is TreeToken)) return false;
            TreeToken tt = (TreeToken) obj;

            if (name != null) return tt.name != null && name.Equals(tt.name); //The object is a string token (i.e: \\neq)
            return tt.paramNumber == this.paramNumber; //The object is a parameter reference (i.e: $1)
        }

        public bool isParamNumber() {
            return name == null;
        }

        public bool isParamName() {
            return name != null && param;
        }

        public int getParamNumber() {
            return paramNumber;
        }
    }
}
