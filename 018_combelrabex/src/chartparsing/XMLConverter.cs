/*
 * Rewrites a grammar whose terminals are XML markup strings into XMLToken terminals, in four
 * passes. The first strips a leading backslash from string terminals. convert2 then scans each
 * rule's right-hand side with a small state machine for "<name attr="value">" and points those
 * symbols at XMLToken terminals, adding new ones as needed. Next, whole "<name>" and "</name>"
 * terminals become begin and end element tokens. Last, the remaining string terminals are filtered
 * for MathML entities and HTML-unescaped.
 */
using com.belrabex.util.xml;

namespace com.belrabex.chartparsing {

    public class XMLConverter {

        private const int BEGIN_ATTR = 0;
        private const int EQUAL_SIGN = 1;
        private const int OPEN_QUOTE = 2;
        private const int ATTRIBUTE_VALUE = 3;

        public static void convert(Grammar g) {
            Terminal[] ts = g.terminal;
            for (int i = 0; i < ts.Length; i++) {
                if (ts[i].isSingleton() && ts[i].value is string) {
                    string name = (string) ts[i].value;
                    // First pass: "\<" becomes "<".
                    ts[i].value = trim0(name);
                }
            }
            convert2(g);
            for (int i = 0; i < ts.Length; i++) {
                if (ts[i].isSingleton() && ts[i].value is string) {
                    string name = (string) ts[i].value;
                    // Third pass: "<b>" becomes a begin token named "b", and "</b>" an end token
                    // named "b", by dropping 1 or 2 leading characters and the closing ">".
                    if (name.StartsWith("<") && name.EndsWith(">")) {
                        int n = name.Length;
                        if (!name.StartsWith("</")) {
                            name = name.Substring(1, n - 2);
                            ts[i].value = new com.belrabex.tokens.XMLToken(name, com.belrabex.tokens.XMLToken.BEGIN_ELEMENT);
                        } else {
                            name = name.Substring(2, n - 3);
                            ts[i].value = new com.belrabex.tokens.XMLToken(name, com.belrabex.tokens.XMLToken.END_ELEMENT);
                        }
                    }
                }
            }

            for (int i = 0; i < ts.Length; i++) {
                if (ts[i].isSingleton() && ts[i].value is string) {
                    string content = (string) ts[i].value;
                    // Last pass, for strings still left.
                    content = WXmlUtils.filterMathMLEntities(content);
                    ts[i].value = WXmlUtils.htmlUnescape(content);
                }
            }
        }

        /// <summary>
        /// Scans every rule's right-hand side, resetting attr and state for each rule. A terminal
        /// such as "&lt;a" (starts with "&lt;", has a letter next and no closing "&gt;") enters
        /// attribute mode. Then each attribute must read name, "=", quote, value symbols, quote,
        /// and a "&gt;" ends the tag. Trace for "&lt;a" href = " X " &gt;: BEGIN_TAG, name, "=",
        /// OPEN_QUOTE, value, CLOSE_QUOTE, END_TAG.
        /// </summary>
        private static void convert2(Grammar g) {
            int rn = g.rules.Length;
            for (int i = 0; i < rn; i++) {
                Terminal t;
                bool attr = false;
                int state = BEGIN_ATTR;
                Rule r = g.rules[i];
                for (int j = 0; j < r.rhs.Length; j++) {
                    if (g.isTerminalCategory(r.rhs[j])) {
                        // A terminal's index in g.terminal is its category id minus
                        // FIRST_TERMINAL_ID; t stays null for nonterminals.
                        t = g.terminal[r.rhs[j] - Grammar.FIRST_TERMINAL_ID];
                    } else {
                        t = null;
                    }
                    if (attr) {
                        switch (state) {
                            case BEGIN_ATTR: {
                                // At the start of an attribute, ">" closes the tag and leaves
                                // attribute mode; any other symbol is taken as the attribute name.
                                if (t != null && t.value.Equals(">")) {
                                    change(g, r, j, new com.belrabex.tokens.XMLToken(">", com.belrabex.tokens.XMLToken.END_TAG_ELEMENT));
                                    attr = false;
                                } else {
                                    state = EQUAL_SIGN;
                                }
                                break;
                            }
                            case EQUAL_SIGN: {
                                // check throws if the symbol is not the expected one.
                                check(t, "=");
                                state = OPEN_QUOTE;
                                break;
                            }
                            case OPEN_QUOTE: {
                                check(t, "\"");
                                state = ATTRIBUTE_VALUE;
                                change(g, r, j, new com.belrabex.tokens.XMLToken("\"", com.belrabex.tokens.XMLToken.OPEN_QUOTE));
                                break;
                            }
                            default: {
                                // Value symbols are left as they are until the closing quote,
                                // which returns the machine to the start of the next attribute.
                                if (t != null && t.value.Equals("\"")) {
                                    state = BEGIN_ATTR;
                                    change(g, r, j, new com.belrabex.tokens.XMLToken("\"", com.belrabex.tokens.XMLToken.CLOSE_QUOTE));
                                }
                                break;
                            }
                        }
                    }//attr
                    else {
                        if (t != null && t.value is string) {
                            string s = (string) t.value;
                            if (s.StartsWith("<") && !s.EndsWith(">") && s.Length > 1 && com.belrabex.std.Character.isLetter(s[1])) {
                                // 't' or 'a' or 'img'...
                                change(g, r, j, new com.belrabex.tokens.XMLToken(s.Substring(1), com.belrabex.tokens.XMLToken.BEGIN_TAG_ELEMENT));
                                attr = true;
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Repoints slot j of r's right-hand side to the terminal with value o, creating that
        /// terminal when lookup gives a negative index.
        /// </summary>
        public static void change(Grammar g, Rule r, int j, object o) {
            int i = g.getTerminalByValue(o);
            if (i < 0) i = addTerminal(g, o);
            r.rhs[j] = i;
        }

        /// <summary>
        /// Grows the terminal array by one. The new terminal's id is FIRST_TERMINAL_ID plus its
        /// index; with 10 terminals, the id is FIRST_TERMINAL_ID + 10.
        /// </summary>
        public static int addTerminal(Grammar g, object o) {
            int n = g.terminal.Length;
            Terminal[] array = new Terminal[n + 1];
            System.Array.Copy(g.terminal, 0, array, 0, n);
            Terminal t = new Terminal();
            t.value = o;
            t.id = n + Grammar.FIRST_TERMINAL_ID;
            array[n] = t;
            g.terminal = array;
            return n + Grammar.FIRST_TERMINAL_ID;
        }

        public static void check(Terminal t, string str) {
            if (!t.value.Equals(str)) {
                throw new com.belrabex.std.Error("Expected " + str + " but found " + t.value);
            }
        }


        /// <summary>
        /// Removes only one leading backslash, so "\\x" becomes "\x".
        /// </summary>
        public static string trim0(string name) {
            if (name.StartsWith("\\")) {
                return name.Substring(1);
            }
            return name;
        }
    }
}
