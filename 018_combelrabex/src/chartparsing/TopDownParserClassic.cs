/*
 * Parses a token sequence by filling a chart until nothing changes, then keeps the result for
 * getChart and getResultTree. parse seeds every rule of the goal at position 0. Whenever a new
 * incomplete edge waits for a nonterminal, addEdge predicts that nonterminal's rules right away.
 * Then whole sweeps over all vertex triples combine incomplete edges with adjacent complete ones
 * until a sweep stores nothing new. The changed flag, set by both add helpers, is the only stop
 * signal. Complete edges of one category and span compete by precedence, and equal-precedence
 * conflicts are reported to standard error.
 */
namespace com.belrabex.chartparsing {

    public class TopDownParserClassic : TopDownParser {

        private Grammar g;

        private int goal;

        private ChartClassic chart;

        /// <summary>
        /// Set when the chart accepts an edge, and reset before each sweep.
        /// </summary>
        private bool changed;

        private com.belrabex.tokens.Tokens tokens;

        private int ambiguities;

        private int nIterations;

        private long ticks;

        private bool withPrecedence = true;

        public TopDownParserClassic(Grammar g, string goal_category) {
            this.g = g;
            goal = g.getCategoryByName(goal_category);
        }

        public void parse(string str) {
            com.belrabex.tokens.PlainTokens tokens = new com.belrabex.tokens.PlainTokens(str);
            parse(tokens);
        }

        public override void parse(com.belrabex.tokens.Tokens p) {
            this.tokens = p;
            com.belrabex.std.Array<object> v = p.getVector();
            chart = new ChartClassic(g, v.length);
            lexicalLookup(p);
            // Seeds every rule of the goal at vertex 0 with an empty span; addEdge then predicts
            // recursively from these edges.
            for (int i = 0; i < g.rules.Length; i++) {
                if (g.rules[i].lhs == goal) {
                    addEdge(0, 0, i, 0, g.rules[i].precedence);
                }
            }
            // repeat until no new edge is added
            do {
                // A sweep ends the loop only when every add it attempted was refused by the chart.
                changed = false;
                fundamentalRule();
            } while (changed);
            chart.showCount();
        }

        private bool fundamentalRule() {
            bool anyAdded = false;
            int nVertices = chart.getNVertices();
            for (int i = 0; i < nVertices; i++) {
                // j starts at i and k at j, so zero-width edges take part. A sweep costs a cubic
                // number of vertex triples, times the edge pairs at each one.
                for (int j = i; j < nVertices; j++) {
                    for (int k = j; k < nVertices; k++) {
                        EdgeArray uncomplete = chart.getUncomplete(i, j);
                        EdgeArray complete = chart.getComplete(j, k);
                        if (uncomplete == null || complete == null) continue;
                        Edge[] uncompleteEdges = uncomplete.array;
                        Edge[] completeEdges = complete.array;
                        int nUncomplete = uncomplete.n;
                        int nComplete = complete.n;
                        for (int u = 0; u < nUncomplete; u++) {
                            for (int c = 0; c < nComplete; c++) {
                                nIterations++;
                                anyAdded |= combine(uncompleteEdges[u], completeEdges[c]);
                            }
                        }
                    }
                }
            }
            return anyAdded;
        }

        /// <summary>
        /// Combines only if the symbol after e1's dot matches e2's category. A terminal edge keeps
        /// its terminal category in its rule field, and a rule edge uses its rule's left-hand side.
        /// </summary>
        private bool combine(Edge e1, Edge e2) {
            Rule r1 = g.rules[e1.rule];
            int expected = r1.rhs[e1.dot];
            int found;
            if (e2.isTerminalRule()) {
                found = e2.rule;
            } else {
                found = g.rules[e2.rule].lhs;
            }
            if (expected != found) return false;

            int prec = e1.precedence;
            // Same precedence rule as elsewhere: a unary rule with precedence 0 inherits its
            // child's precedence.
            if (prec == 0 && r1.rhs.Length == 1) prec = e2.precedence;
            Edge newEdge = addEdge(e1.start, e2.stop, e1.rule, e1.dot + 1, prec);
            // A refused edge gets no back-pointers, and the combination counts as not added.
            if (newEdge == null) return false;
            newEdge.start0 = e1.start;
            newEdge.end0 = e1.stop;
            newEdge.edge0 = e1.id;
            newEdge.start1 = e2.start;
            newEdge.end1 = e2.stop;
            newEdge.edge1 = e2.id;
            return true;
        }

        public override void addTerminal(int i, int j, int category) {
            // The terminal category goes in the rule slot, with dot 1 and precedence 0.
            addCompleteEdge(i, j, category, 1, 0);
        }

        /// <summary>
        /// The edge is complete when its dot has reached the end of the rule's right-hand side.
        /// </summary>
        private Edge addEdge(int start, int end, int rule, int gap, int prec) {
            Rule r = g.rules[rule];
            if (gap == r.rhs.Length) {
                return addCompleteEdge(start, end, rule, gap, prec);
            }
            Edge e = addIncompleteEdge(start, end, rule, gap, prec);
            // Prediction recurses only through incomplete edges the chart newly accepts, so a
            // refused edge stops the recursion.
            if (e == null) return null;
            int next = r.rhs[gap];
            if (next < Grammar.FIRST_TERMINAL_ID) {
                // predict every rule that can produce the next symbol
                for (int i = 0; i < g.rules.Length; i++) {
                    if (g.rules[i].lhs == next) {
                        nIterations++;
                        // Every rule for the next nonterminal gets an empty edge at end, which may
                        // predict further in turn.
                        addEdge(end, end, i, 0, g.rules[i].precedence);
                    }
                }
            }
            return e;
        }

        private Edge addCompleteEdge(int start, int end, int rule, int gap, int prec) {
            // Precedence competition applies only to rule edges; terminal edges go straight to the
            // chart.
            if (withPrecedence && rule < Grammar.FIRST_TERMINAL_ID) {
                EdgeArray existing = chart.getComplete(start, end);
                if (existing != null) {
                    Rule r = g.rules[rule];
                    for (int i = 0; i < existing.n; i++) {
                        nIterations++;
                        Edge other = existing.array[i];
                        if (other.rule >= Grammar.FIRST_TERMINAL_ID) continue;
                        Rule otherRule = g.rules[other.rule];
                        // Only a stored rule edge with the same left-hand side competes. The first
                        // such edge decides, and the method returns from inside the loop.
                        if (r.lhs != otherRule.lhs) continue;

                        // Different rules with equal precedence are counted and printed with both
                        // derivations, then the tie rule below still picks one.
                        if (!r.Equals(otherRule) && prec == other.precedence) {
                            ambiguities++;
                            System.Console.Error.WriteLine("Ambiguity: (" + start + "," + end + ") " + rule + "(" + prec + ") & " + other.rule + "(" + other.precedence + ")");
                            ChartUtilsForClassic utils = new ChartUtilsForClassic(g, r.lhs, chart);
                            ChartNode node = utils.findRule(start, end, r);
                            System.Console.Error.Write(utils.toRules(node, tokens) + " ");
                            System.Console.Error.WriteLine(ChartTree.toString2(node, tokens));
                            node = utils.findRule(start, end, otherRule);
                            System.Console.Error.Write(utils.toRules(node, tokens) + " ");
                            System.Console.Error.WriteLine(ChartTree.toString2(node, tokens));
                        }
                        // the higher precedence wins, on a tie the rule declared first
                        if (prec > other.precedence || (prec == other.precedence && r.id < otherRule.id)) {
                            return chart.changeCompleteEdge(start, end, rule, gap, i, prec);
                        }
                        return null;
                    }
                }
            }
            Edge added = chart.addCompleteEdge(start, end, rule, gap, prec);
            if (added != null) changed = true;
            return added;
        }

        private Edge addIncompleteEdge(int start, int end, int rule, int gap, int prec) {
            Edge added = chart.addUncompleteEdge(start, end, rule, gap, prec);
            if (added != null) changed = true;
            return added;
        }

        public override void showStatistics() {
            System.Console.Write(ticks);
            System.Console.WriteLine(" ms");
            System.Console.WriteLine("Ambiguities: " + ambiguities);
        }

        public override Chart getChart() {
            return chart;
        }

        public override com.belrabex.tokens.Tokens getTokens() {
            return tokens;
        }

        public override ParserResult getResultTree() {
            return new ParserResult(getChart(), g, g.categories[goal].name, getTokens());
        }

        public override Grammar getGrammar() {
            return g;
        }

        public override int getGoal() {
            return goal;
        }
    }
}
