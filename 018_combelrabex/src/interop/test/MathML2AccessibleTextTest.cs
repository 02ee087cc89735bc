/*
 * Data-driven test case for MathML2AccessibleText conversions between MathML and accessible text.
 * Each instance holds one case (id, type, input, expected output and optional language), and test
 * runs one direction or a round trip depending on type, reporting through the given Assertions.
 * run registers this class for "assert" entries, loads the case list from the tests directory,
 * executes every case and raises if any failed; main and Main are the entry points for that.
 */
using System;
using com.belrabex.std;
using com.belrabex.editor;

namespace com.belrabex.interop.test {
    public class MathML2AccessibleTextTest : com.belrabex.util.test.Test {
        public static string TYPE_M2A = "m2a";
        public static string TYPE_A2M = "a2m";
        public static string TYPE_A2M2A = "a2m2a";
        public static string TYPE_M2A2M = "m2a2m";
        private string id;
        private string type;
        private string input;
        private string output;
        private string lang;
        /// <summary>
        /// One converter is shared by all instances and created lazily on first use by getM2A.
        /// </summary>
        private static MathML2AccessibleText m2a = null;

        public MathML2AccessibleTextTest() {
        }

        public MathML2AccessibleTextTest(string id) {
            setId(id);
        }

        public void test(com.belrabex.util.test.Assertions ass) {
            // The language defaults to "en" when the case gives none.
            string l = (lang != null) ? lang : "en";
            try {
                if (TYPE_M2A.Equals(getType())) {
                    testM2A(ass, l, getInput(), getOutput());
                } else if (TYPE_A2M.Equals(getType())) {
                    testA2M(ass, l, getInput(), getOutput());
                } else if (TYPE_A2M2A.Equals(getType())) {
                    // Round trip: the first call converts input and compares it with output, and
                    // the second converts output back and compares it with input; an a2m2a case
                    // with text T and MathML M thus checks T to M and M to T.
                    testA2M(ass, l, getInput(), getOutput());
                    testM2A(ass, l, getOutput(), getInput());
                } else if (TYPE_M2A2M.Equals(getType())) {
                    testM2A(ass, l, getInput(), getOutput());
                    testA2M(ass, l, getOutput(), getInput());
                }
            } catch (Exception ex) {
                // A thrown exception is recorded as a failed assertion prefixed with the case id,
                // then rethrown wrapped in Error so the caller sees it as well.
                ass.testAssert(false, getMessageHead() + ex.Message);
                throw new Error(ex);
            }
        }

        private void testM2A(com.belrabex.util.test.Assertions ass, string lang, string  input, string output) {
            MathML2AccessibleText m2a = getM2A();
            string ans = m2a.mathML2AccessibleText(input, lang);
            // Text output must match the expected string exactly.
            ass.testAssert(ans.Equals(output), getMessageHead()
                    + "Computed: " + ans + ". Expected: " + output + ".\n");
        }

        private void testA2M(com.belrabex.util.test.Assertions ass, string lang, string input, string output) {
            MathML2AccessibleText m2a = getM2A();
            string ans = m2a.accessibleText2mathML(input, lang);
            // MathML is compared as XML after both sides are normalized, so attributes on the root
            // element or a missing math wrapper do not cause a mismatch.
            ass.testAssertXML(normalizeMathML(ans), normalizeMathML(output), "Computed now: ", "Expected: ", getMessageHead());
        }

        private string getMessageHead() {
            // For example, a case with id 7 produces the prefix "Assert id=7. ".
            return "Assert id=" + getId() + ". ";
        }

        private MathML2AccessibleText getM2A() {
            if (m2a == null)
                m2a = new MathML2AccessibleText();
            return m2a;
        }

        private void run() {
            com.belrabex.util.test.TestList tl = new com.belrabex.util.test.TestList();
            tl.addClass("assert", typeof(MathML2AccessibleTextTest));
            string path = getTestsPath();
            // Prints the resolved tests directory, which helps when the case list cannot be found.
            Console.WriteLine("Tests path: " + com.belrabex.system.Storage.getCurrentPath() + "/" + path);
            tl.loadTestList("accessibletext-mathml", path);
            tl.execute();
            tl.raiseExceptionOnError();
        }

        private string normalizeMathML(string mml) {
            // An opening math tag that carries attributes becomes a bare <math>, then missing root
            // tags are added; for example, "<math display=\"block\"><mi>x</mi></math>" and
            // "<mi>x</mi>" both become "<math><mi>x</mi></math>".
            mml = new EReg("<math[^>]+>").replace(mml, "<math>");
            if (!mml.StartsWith("<math>"))
                mml = "<math>" + mml;
            if (!mml.EndsWith("</math>"))
                mml = mml + "</math>";
            return mml;
        }

        private string getTestsPath() {
            return "tests/mathml2accessibletext";
        }

        public string getId() {
            return id;
        }

        public void setId(string id) {
            this.id = id;
        }

        public void setType(string type) {
            this.type = type;
        }

        public string getType() {
            return type;
        }

        public void addInput(string input) {
            this.input = input;
        }

        public string getInput() {
            return input;
        }

        public void addOutput(string output) {
            this.output = output;
        }

        public string getOutput() {
            return output;
        }

        public void setLang(string lang) {
            this.lang = lang;
        }

        public string getLang() {
            return lang;
        }
        // Only for testing purposes.

        public static void main(string[] argv) {
            // A bare instance is built only to call run; the cases themselves are created by
            // TestList.
            MathML2AccessibleTextTest m2at = new MathML2AccessibleTextTest();
            m2at.run();
        }

        public static void Main(string[] argv) {
            main(argv);
        }

    }
}
