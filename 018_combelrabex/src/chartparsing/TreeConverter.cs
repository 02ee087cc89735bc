/*
 * Rewrites a grammar's string markers into TreeToken objects, in place. For singleton terminals,
 * and for each entry of a rule's "transformation" list, "(", ")" and "," become literal
 * TreeTokens. "$2" becomes a numbered reference and "$expr" a named one. Transformation entries
 * then lose one leading backslash, so "\$x" stays the literal string "$x". Terminal values get
 * only the first step.
 */
namespace com.belrabex.chartparsing {

    public class TreeConverter {

        public static void convert(Grammar g, bool terminals, bool transformation) {
            if (terminals) {
                Terminal[] ts = g.terminal;
                for (int i = 0; i < ts.Length; i++) {
                    if (ts[i].isSingleton()) {
                        ts[i].value = transform(ts[i].value);
                    }
                }
            }
            if (transformation) {
                Rule[] rs = g.rules;
                for (int i = 0; i < rs.Length; i++) {
                    object[] trans = (object[]) rs[i].getProperty("transformation");
                    if (trans != null) {
                        for (int j = 0; j < trans.Length; j++) {
                            trans[j] = transform(trans[j]);
                            trans[j] = transform0(trans[j]);
                        }
                    }
                }
            }
        }

        private static object transform(object obj) {
            // Anything other than a string is returned unchanged.
            if (obj is string) {
                string cad = (string) obj;
                if (cad.Equals("(") || cad.Equals(")") || cad.Equals(",")) {
                    return new TreeToken(cad);
                } else if (cad.StartsWith("$")) {
                    // The rest after "$" is a child index if Std.isInteger accepts it, and a name
                    // otherwise.
                    cad = cad.Substring(1);
                    if (com.belrabex.std.Std.isInteger(cad)) {
                        int x = com.belrabex.std.Std.parseInt(cad);
                        return new TreeToken(x);
                    }
                    return new TreeToken(cad, true);
                }
            }
            return obj;
        }

        private static object transform0(object obj) {
            if (obj is string) {
                string cad = (string) obj;
                // Runs after transform, so an escaped "$" or parenthesis is already past the
                // marker check.
                if (cad.StartsWith("\\")) {
                    return cad.Substring(1);
                }
            }
            return obj;
        }
    }
}
