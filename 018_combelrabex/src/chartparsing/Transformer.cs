/*
 * Builds a new token sequence from a parse tree and serves it through the Tokens interface, with a
 * map back to parent positions. transform() must run first, since it fills tokens and pm, which
 * getVector and the position methods read. The recursive transform processes the children first,
 * then the node through transformNode. It calls the start, end-children and end-node handlers in
 * that order around those steps. A terminal copies its parent token. A rule without a
 * "transformation" property concatenates its children's output. Otherwise the property lists
 * numbered or named child references and literal tokens.
 */
namespace com.belrabex.chartparsing {

    public class Transformer : com.belrabex.tokens.Tokens {
        private com.belrabex.tokens.Tokens parent;
        private com.belrabex.std.Array<object> parentTokens;
        private Grammar grammar;
        private ChartNode tree;
        private com.belrabex.tokens.PositionsMap pm;
        private com.belrabex.std.Array<object> eventHandlers;
        private com.belrabex.std.Array<object> tokens;


        public Transformer(com.belrabex.tokens.Tokens parent, Grammar grammar, ChartNode resultTree) {
            this.parent = parent;
            parentTokens = parent.getVector();
            this.grammar = grammar;
            tree = resultTree;
            pm = new com.belrabex.tokens.PositionsMap();
            eventHandlers = new com.belrabex.std.Array<object>();
        }

        public void transform() {
            com.belrabex.std.Array<object> result = transform(tree);
            tokens = new com.belrabex.std.Array<object>();
            for (int i = 0; i < result.length; i++) {
                TransformedToken token = (TransformedToken) result.get(i);
                tokens.push(token.token);
                // Output token i covers span (i, i+1) in the new sequence, and that span maps to
                // the parent span the token came from.
                pm.add(i, i + 1, token.start, token.end);
            }

        }

        public void addEventHandler(TransformEventHandler teh) {
            eventHandlers.push(teh);
        }

        private com.belrabex.std.Array<object> transform(ChartNode c) {
            callStartNodeTransformEvent(c);

            //Transform children
            com.belrabex.std.Array<object>[] childrenTransformation = new com.belrabex.std.Array<object>[c.children.Length];
            // Children are transformed first, since a node's output is built from theirs.
            for (int i = 0; i < c.children.Length; i++) {
                childrenTransformation[i] = transform(c.children[i]);
            }

            //End children transformation
            callEndChildrenTransformEvent(c, childrenTransformation);

            //Transform node
            com.belrabex.std.Array<object> result = transformNode(c, childrenTransformation);

            callEndNodeTransformEvent(c, result);

            return result;

        }

        private com.belrabex.std.Array<object> transformNode(ChartNode c, com.belrabex.std.Array<object>[] childrenTransformation) {
            com.belrabex.std.Array<object> result = new com.belrabex.std.Array<object>();
            TransformedToken newNode = null;
            if (c.isTerminal) {
                //Terminals
                if (c.end - c.start == 1) {
                    // A one-wide terminal copies the parent token at its start position.
                    object o = parentTokens.get(c.start);
                    newNode = new TransformedToken(o, c.start, c.end);
                } else if (c.end - c.start == 0) {
                    // A zero-wide terminal yields a null token with an empty span. Any other width
                    // throws.
                    newNode = new TransformedToken(null, c.start, c.end);
                } else {
                    throw new com.belrabex.std.Error("Corrupted terminal node: " + c.ToString());
                }
                result.push(newNode);
            } else {
                Rule rule = grammar.rules[c.rule];
                // The property is an object array, whose strings TreeConverter has turned into
                // TreeTokens.
                object[] transformation = (object[]) rule.getProperty("transformation");

                //Default Transformation
                if (transformation == null) {
                    // Without a property, the output is the children's outputs joined in order.
                    for (int i = 0; i < childrenTransformation.Length; i++) {
                        result.addAll(childrenTransformation[i]);
                    }
                }//Custom Transformation
                else {
                    for (int i = 0; i < transformation.Length; i++) {
                        object o = transformation[i];
                        if ((o is TreeToken) && ((TreeToken) o).isParamNumber()) {
                            // References are 1-based: $1 selects child index 0. An index below 0
                            // or past the last child throws.
                            int num = ((TreeToken) o).getParamNumber() - 1;
                            if (num >= childrenTransformation.Length || num < 0) {
                                throw new com.belrabex.std.Error("Error index out of bounds in transformation rule: " + grammar.ruleToString(rule.lhs));
                            }
                            result.addAll(childrenTransformation[num]);
                        }//Token named (lhsname)
                        else if ((o is TreeToken) && ((TreeToken) o).isParamName()) {
                            string elem = ((TreeToken) o).name;
                            bool error = false;
                            // A name is looked up in rhsnames, and the first matching child's
                            // output is appended. The error flag actually records that a match was
                            // found.
                            if (rule.rhsnames != null) {
                                for (int j = 0; j < rule.rhsnames.Length && !error; j++) {
                                    if (elem.Equals(rule.rhsnames[j])) {
                                        result.addAll(childrenTransformation[j]);
                                        error = true;
                                    }
                                }
                            }
                            if (!error)
                                throw new com.belrabex.std.Error("Error identifier \"" + elem + "\" not found in transformation rule: " + grammar.ruleToString(rule.lhs));
                        } else {
                            // Any other entry is a literal token, whose span is derived from its
                            // neighbours in the output.
                            long[] positions = findTransformationTerminalPositions(i, c, result, transformation);
                            newNode = new TransformedToken(transformation[i], positions[0], positions[1]);
                            result.push(newNode);
                        }
                    }

                }
            }
            return result;
        }

        private void callStartNodeTransformEvent(ChartNode c) {
            for (int i = 0; i < eventHandlers.length; i++) {
                TransformEventHandler teh = (TransformEventHandler) eventHandlers.get(i);
                teh.startNodeTransform(c);
            }
        }

        private void callEndChildrenTransformEvent(ChartNode c, com.belrabex.std.Array<object>[] childrenTransformation) {
            for (int i = 0; i < eventHandlers.length; i++) {
                TransformEventHandler teh = (TransformEventHandler) eventHandlers.get(i);
                teh.endChildrenTransform(c, childrenTransformation);
            }
        }

        private void callEndNodeTransformEvent(ChartNode c, com.belrabex.std.Array<object> transformation) {
            for (int i = 0; i < eventHandlers.length; i++) {
                TransformEventHandler teh = (TransformEventHandler) eventHandlers.get(i);
                teh.endNodeTransform(c, transformation);
            }
        }


        /// <summary>
        /// Derives a literal's span. The start is the node start for the first entry or an empty
        /// output, and otherwise the end of the last emitted token. The end is the node end for the
        /// last entry. If the next entry is $n, it is child n's start, and otherwise it equals
        /// start. For example, ["(", "$1", ")"] on node 2..7, with child 1 at 3..6 producing tokens
        /// up to 6, gives "(" the span 2..3 and ")" the span 6..7.
        /// </summary>
        private static long[] findTransformationTerminalPositions(int i, ChartNode c, com.belrabex.std.Array<object> result, object[] ruleTransformation) {
            long start;
            if (i == 0 || result.length == 0) {
                start = c.start;
            } else {
                start = ((TransformedToken) result.peek()).end;
            }
            long end;
            if (i == ruleTransformation.Length - 1) {
                end = c.end;
            } else {
                object next = ruleTransformation[i + 1];
                if ((next is TreeToken) && ((TreeToken) next).isParamNumber()) {
                    end = c.children[((TreeToken) next).getParamNumber() - 1].start;
                } else {
                    end = start;
                }
            }
            // Swaps the bounds so that start is never after end.
            if (start > end) {
                long aux = start;
                start = end;
                end = aux;
            }
            return new long[]{start, end};
        }

        public com.belrabex.std.Array<object> getVector() {
            return tokens;
        }

        public com.belrabex.tokens.Tokens getParent() {
            return parent;
        }

        public long[] getParentPositions(long begin, long end) {
            // Converts a span of this sequence into the parent's coordinates, using the mapping
            // built by transform().
            return pm.get(begin, end, false);
        }

        public string toStringPosition(long begin, long end) {
            long[] positions = pm.get(begin, end, false);
            // Maps the span, then lets the parent render it.
            return parent.toStringPosition(positions[0], positions[1]);
        }

        public override string ToString() {
            return com.belrabex.tokens.PlainTokens.toString2(getVector(), true);
        }
    }
}
