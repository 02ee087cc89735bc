/*
 * Parses a token sequence top-down, using a stack of pending edges as its work list. parse puts
 * the lexical edges into the chart and pushes predictions for the goal at position 0, then pops
 * and processes edges until none remain. process stores each edge through addEdge, combines it
 * with stored partners by the fundamental rule and, for incomplete edges, predicts the next
 * category once per position. New edges are only pushed onto pending, so the chart and the pending
 * stack are the state every step shares. An ambiguity that cannot be resolved raises
 * ChartParsingException, which stops the parse and is kept on the chart.
 */
namespace com.belrabex.chartparsing {

    public class TopDownParser2 : TopDownParser {

        //
        // Optimized version of the TopDown parser to avoid computing twice times the same derivations.
        //
        private const bool DELAY_ADD = true;
        private const bool CHECK_DURING = false;
        private const bool CHECK_AT_END = false;
        private const bool SORT_PENDING = false;

        private Grammar g;

        private int goal;

        private Chart2 chart;

        private bool withPrecedence = true;

        private com.belrabex.tokens.Tokens tokens;

        private int ambiguities;

        private int nIterations;

        private long ticks;

        private string sgoal;
        // computation steps
        private com.belrabex.std.Array<Edge> pending = new com.belrabex.std.Array<Edge>();

        public TopDownParser2(Grammar g, string goal_category) {
            this.g = g;
            sgoal = goal_category;
            // The goal is resolved from its name once; sgoal keeps the name as given.
            goal = g.getCategoryByName(goal_category);
        }

        public void parse(string str) {
            com.belrabex.tokens.PlainTokens tokens = new com.belrabex.tokens.PlainTokens(str);
            parse(tokens);
        }

        private Chart chartClassic;

        private int[] filterRules;

        public override void parse(com.belrabex.tokens.Tokens p) {
            // Per-rule filter cache, indexed by rule id and rebuilt on every parse: 0 means not
            // yet computed, 1 means the rule passes filter, -1 means it does not.
            filterRules = new int[g.rules.Length];
            this.tokens = p;
            com.belrabex.std.Array<object> v = p.getVector();
            // The chart is sized from the token count, so positions run from 0 to the number of
            // tokens.
            chart = new Chart2(g, v.length);
            lexicalLookup(p); //adds terminal edges to the chart.
            // Only pushes prediction edges; nothing from them reaches the chart until the loop
            // below pops them.
            topDown(goal, 0);

            try {

                // pending is used as a stack, so the most recently derived edge is handled first;
                // each processed edge may push more work.
                while (!pending.isEmpty()) {
                    Edge e = pending.pop();
                    process(e);
                }
            } catch (ChartParsingException exc) {
                // Remaining work is dropped on error, while edges already stored stay in the chart
                // next to the recorded error.
                pending = new com.belrabex.std.Array<Edge>();
                chart.lastError = exc;
            }
        }

        public void process(Edge e) {
            // Continues with the edge addEdge returns, which is the edge now held by the chart,
            // not necessarily the argument.
            e = addEdge(e); //can return null if the edge is not added.
            if (e == null) {
                return;
            }

            // Edges arrive in any order, so each pairing is tried from both sides: whichever of
            // the two partners is stored second finds the other here.
            if (e.isComplete(g)) {
                int lhsId = e.getLhs(g);
                // Incomplete edges indexed under this edge's start and under its left-hand
                // category as their dot symbol are the ones this complete edge can advance.
                EdgeArray uncompleteWithGaps = chart.getUncompleteWithGap(e.start, lhsId);
                Edge e2 = e;
                for (int i = 0; i < uncompleteWithGaps.n; i++) {
                    Edge e1 = uncompleteWithGaps.array[i];
                    fundamentalRule(e1, e2);
                }

            } else {
                int dotSymbol = e.getDotSymbol(g);
                // Complete edges that start where this edge stops and whose category is the symbol
                // after its dot.
                EdgeArray completeWithStarts = chart.getCompleteWithStart(e.stop, dotSymbol);
                Edge e1 = e;
                for (int i = 0; i < completeWithStarts.n; i++) {
                    Edge e2 = completeWithStarts.array[i];
                    fundamentalRule(e1, e2);
                }

                // The first time an incomplete edge waits for a category at a position, the rules
                // of that category are predicted there; later edges waiting for the same pair only
                // combine with what is already stored.
                if (topDownExpandCondition(e.stop, dotSymbol)) {
                    topDown(dotSymbol, e.stop);
                }

            }
        }

        /// <summary>
        /// Advances e1's dot over e2, spanning from e1.start to e2.stop. The precedence is e1's,
        /// except that a unary rule with precedence 0 takes its child's. For example, A -&gt; B
        /// with precedence 0 over a B edge of precedence 3 yields precedence 3.
        /// </summary>
        private void fundamentalRule(Edge e1, Edge e2) {
            int prec = e1.precedence;
            Rule r = g.rules[e1.rule];
            if (prec == 0 && r.rhs.Length == 1) prec = e2.precedence;
            Edge newEdge;
            newEdge = new Edge(e1.start, e2.stop, e1.rule, e1.dot + 1, prec);
            if (newEdge != null) {
                // Back-pointers to the two combined edges; depends follows edge1 from them.
                newEdge.start0 = e1.start;
                newEdge.end0 = e1.stop;
                newEdge.edge0 = e1.id;
                newEdge.start1 = e2.start;
                newEdge.end1 = e2.stop;
                newEdge.edge1 = e2.id;
            }
            // The new edge is only queued; duplicates and conflicts are resolved when it is popped
            // and passed to addEdge.
            addPending(newEdge);
        }

        public override void addTerminal(int i, int j, int category) {
            // Terminal edges go straight into the chart without passing through pending.
            chart.addTerminal(i, j, category);
        }

        private Edge addEdge(int start, int end, int rule, int gap, int prec) {
            Edge e = new Edge(start, end, rule, gap, prec);
            return addEdge(e);
        }

        /// <summary>
        /// Stores an edge, or returns null to drop it. A complete edge is compared with stored
        /// complete edges that have the same start, category and stop. An equal edge drops it.
        /// Otherwise disambiguate decides, and a winner overwrites the loser's slot in place.
        /// </summary>
        private Edge addEdge(Edge e) {
            if (e.isComplete(g)) {
                int lhs = e.getLhs(g);
                EdgeArray sames = chart.getCompleteWithStart(e.start, lhs);
                if (sames != null) {
                    for (int i = 0; i < sames.n; i++) {
                        Edge e2 = sames.array[i];
                        if (e2.stop == e.stop) {
                            if (e.Equals(e2)) {
                                return null;
                            }
                            // GREATER keeps e unless e is built on top of e2, LOWER drops e, and
                            // any other result falls back to the dependency tests below.
                            int cmp = disambiguate(e, e2);
                            if (cmp == Constants.GREATER) {
                                if (depends(e, e2)) {
                                    Chart.show(g, e);
                                    Chart.show(g, e2);
                                    return null;
                                }
                                // e is better
                                sames.array[i] = e;
                                // The loser's id is reported to the chart together with the
                                // replacing edge.
                                chart.changeNotify(e2.id, e);
                                return e;
                            } else if (cmp == Constants.LOWER) {
                                return null;
                            } else {
                                // On a tie, an edge that merely wraps the other through its
                                // last-child chain is dropped, while the wrapped one is replaced
                                // by the wrapper. Unrelated edges throw, which ends the parse.
                                if (depends(e, e2)) {
                                    return null;
                                }
                                if (depends(e2, e)) {
                                    sames.array[i] = e;
                                    chart.changeNotify(e2.id, e);
                                    return e;
                                }
                                throw new ChartParsingException("Ambiguity found. " + Chart.toString2(g, e) + " width " + Chart.toString2(g, e2), e.start, e.stop);
                            }

                        }
                    }
                }
                // With no competitor, the complete edge is indexed by its start and left-hand
                // category.
                e = chart.addCompleteWithStart(lhs, e);
            } else {
                int dotSymbol = e.getDotSymbol(g);
                // An incomplete edge is indexed by the symbol after its dot, which is the key that
                // process uses to find it from complete edges.
                e = chart.addUncompleteWithGap(dotSymbol, e);
            }
            return e;
        }

        public override void showStatistics() {
            Logger.finest("" + ticks);
            Logger.finestln(" ms");
            Logger.finestln("Ambiguities: " + ambiguities);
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

        /// <summary>
        /// Returns true only on the first call for a given position and category, and marks that
        /// pair, so any later call returns false.
        /// </summary>
        private bool topDownExpandCondition(int i, int B) {
            bool isConsidered = chart.isConsidered(i, B);
            if (!isConsidered) chart.setConsidering(i, B, true);
            return !isConsidered;
        }

        public override Grammar getGrammar() {
            return g;
        }

        public override int getGoal() {
            return goal;
        }

        public void showPending() {
            Logger.finestln("Pending:");
            for (int i = 0; i < pending.length; i++) {
                Edge e = pending.get(i);
                Chart.show(g, e);
            }
        }

        private void addPending(Edge e) {
            pending.push(e);
        }

        /// <summary>
        /// checkComplete and checkUncomplete look for an edge with the same span in chartClassic
        /// and throw Error when equalsEdge matches none of them.
        /// </summary>
        private void checkComplete(Edge e) {
            EdgeArray edges = chartClassic.getComplete(e.start, e.stop);
            if (!check(e, edges)) throw new com.belrabex.std.Error("Edge not found.");
        }

        private void checkUncomplete(Edge e) {
            EdgeArray edges = chartClassic.getUncomplete(e.start, e.stop);
            if (!check(e, edges)) throw new com.belrabex.std.Error("Edge not found.");
        }

        private bool check(Edge e, EdgeArray ea) {
            if (ea != null) {
                for (int i = 0; i < ea.n; i++) {
                    Edge e2 = ea.array[i];
                    if (equalsEdge(e2, e)) return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Beyond Edge.Equals, also requires the same child spans; the child edge ids are not
        /// compared.
        /// </summary>
        private bool equalsEdge(Edge e1, Edge e2) {
            if (!e1.Equals(e2)) return false;
            if (e1.start0 != e2.start0 || e1.start1 != e2.start1 || e1.end0 != e2.end0 || e1.end1 != e2.end1) return false;
            return true;
        }

        private void topDown(int B, int stop) {
            // Category ids at or above FIRST_TERMINAL_ID are terminals and are never expanded.
            if (B >= Grammar.FIRST_TERMINAL_ID) return;
            Rule[] rules = g.ruleByCategory[B];
            for (int i = 0; i < rules.Length; i++) {
                Rule r = rules[i];
                int filterRule = filterRules[r.id]; //filters have been precomputed to avoid to repeat the same calculation for each position
                // filter is evaluated at most once per rule in each parse, however many positions
                // predict that rule.
                if (filterRule == 0) {
                    bool filteredRule = filter(r);
                    if (filteredRule) filterRule = 1;
                    else filterRule = -1;
                    filterRules[r.id] = filterRule;
                }
                if (filterRule == 1) {
                    Edge edge;
                    // Prediction edge: empty span at stop, dot 0, with the rule's own precedence.
                    edge = new Edge(stop, stop, r.id, 0, r.precedence);
                    addPending(edge);
                }
            }
        }

        /// <summary>
        /// Walks from e along the last-child links (edge1) and returns true if it reaches e0 by
        /// reference. ties holds the visited edges, so meeting one again ends the walk with false.
        /// Example: e is A -&gt; B over x, and x's edge1 is e0, so e0 is reached on the second
        /// step.
        /// </summary>
        private bool depends(Edge e, Edge e0) {
            com.belrabex.std.Array<object> ties = new com.belrabex.std.Array<object>();
            bool done;
            Edge e2 = e;
            do {
                done = true;
                if (!ties.contains(e2)) {
                    if ((object)e2 == (object)e0) {
                        return true;
                    }
                    done = false;
                    ties.push(e2);
                }
                // Moves to the last child of the current edge.
                e2 = chart.getEdge(e2.edge1);
            } while (!done);
            return false;
        }

        public override string tokensToString() {
            com.belrabex.std.StringBuf output = new com.belrabex.std.StringBuf();
            // Returns an empty string when there are no tokens or no vector. Otherwise each token
            // gets one line with its span, such as "(0,1) a".
            if (tokens == null) return "";
            com.belrabex.std.Array<object> v = tokens.getVector();
            if (v == null) return "";
            for (int j = 0; j < v.length; j++) {
                output.add("(" + j + "," + (j + 1) + ") ");
                output.add(v.get(j));
                output.add("\n");
            }
            return output.ToString();
        }
    }
}
