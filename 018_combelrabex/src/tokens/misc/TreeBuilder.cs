/*
 * Builds an expression tree from a token sequence by reducing a stack of StackItem entries. eval
 * pushes each token; every ")" makes forceEvaluate reduce back to its "(" or to a function name
 * just before it, and a final forceEvaluate(0) reduces the rest. Each reduction replaces entries
 * with one whose value comes from oper.operate, a TreeNode by default, and keeps the token indices
 * that toStringPosition turns into error text.
 */
namespace com.belrabex.tokens.misc
{
	using System;
	using com.belrabex.std;

    public class TreeBuilder : Operator
    {
        /// <summary>
        /// isOperant wraps a token in @ before searching, so "+" matches as "@+@"; any text not
        /// found here, "!" included, counts as an operand.
        /// </summary>
        private const string OPERANTS = "@+@-@*@/@^@(@)@,@";
        
        private Tokens tokens;
        
        /// <summary>
        /// Defaults to this builder; setOper replaces it with another Operator, which then receives
        /// each operator and its flattened arguments.
        /// </summary>
        private Operator oper;
        
        private Array<object> stack = new Array<object>();
        
		public TreeBuilder()
		{
            this.oper = this;
		}
		
		public void eval(Tokens ts)
		{
            this.tokens = ts;
            this.stack.clear();
            Array<object> v = ts.getVector();
            for (int i = 0; i < v.Length; i++)
            {
                process(v.get(i), i, i + 1);
            }
            
            forceEvaluate(0);
            // The final reduction leaves at most one entry, so this check catches only an empty
            // stack.
            if (this.stack.Length == 0)
                throw new Exception("Parse error");
		}
		
		public void process(System.Object obj, int begin, int end)
		{
            // ")" is never pushed; it only starts the reduction.
            if (Equals(obj, ")"))
            {
                int j = findColapse("(");
                forceEvaluate(j);
            }
            else
            {
                StackItem si = new StackItem();
                si.value = obj;
                si.prec = getPrecedence(obj);
                si.begin = begin;
                si.end = end;
                stack.push(si);
            }
		}

        public bool Equals(object o, string str)
        {
            return o.ToString().Equals(str);
        }

        public void forceEvaluate(int i)
        {
            int j = stack.Length - 1;
            do
            {
                // n is the top index; r is the top value, l the one under it and s the one under
                // that, with j moving down as each is read.
                int n = j;
                object r = getValue(j--);
                if (j >= i)
                {
                    // Unary
                    object l = getValue(j--);
                    // Checked before application, so "! x" becomes a unary node rather than app(!,
                    // x).
                    if (!isOperant(r) && Equals(l, "!"))
                    {
                        findEvaluateDone(l, new object[] { r }, j, n);
                        // The new entry sits at j + 1, so j++ points at it, and the loop goes on
                        // while it lies above i.
                        j++;
                        continue;
                    }
                    // (x)
                    if (Equals(l, "("))
                    {
                        // (x)
                        object rows = stack.pop();
                        // Removes the "(" under a single value: [(, x] becomes [x].
                        stack.pop();
                        stack.push(rows);
                        j++;
                        continue;
                    }
                    // f x
                    if (!isOperant(r) && !isOperant(l))
                    {
                        // Two adjacent operands mean application: [f, x] becomes app(f, x), and
                        // when x is the comma list [2, 3], flattening gives app(f, 2, 3).
                        findEvaluateDone("app", new object[] { l, r }, j, n);
                        j++;
                        continue;
                    }
                    // - x
                    if (!isOperant(r) && (Equals(l, "-") || Equals(l, "+")))
                    {
                        bool b = true;
                        // A sign is unary only if nothing lies below it in range or the entry
                        // below is an operator: in "( + 3 )" it is unary, while "2 + 3" goes on to
                        // the binary case.
                        if (j >= i)
                        {
                            b = isOperant(getValue(j));
                        }
                        if (b)
                        {
                            findEvaluateDone(l, new object[] { r }, j, n);
                            j++;
                            continue;
                        }
                    }
                    // x op y
                    if (j >= i)
                    {
                        object s = getValue(j--);
                        if (!isOperant(r) && !isOperant(s) &&
                           (Equals(l, "+") || Equals(l, "-") ||
                            Equals(l, "*") || Equals(l, "/") ||
                            Equals(l, "^") || Equals(l, ",")))
                        {
                            findEvaluateDone(l, new object[] { s, r }, j, n);
                            j++;
                            continue;
                        }
                    }
                    findEvaluateError(i, j);
                }
                if (j > i)
                    findEvaluateError(i, j);
            } while (j > i);
        }

        private object getValue(int j)
        {
            StackItem si = (StackItem)stack.get(j);
            return si.value;
        }

        public object findEvaluateError(int i, int j)
        {
            StackItem si = (StackItem)stack.get(j);
            throw new Exception("Parse error at position " + tokens.toStringPosition(si.begin, si.end));
        }

        public object findEvaluateDone(object op, object[] args, int j, int n)
        {
            args = this.flatten(args);
            object value;
            StackItem si = new StackItem();
            si.prec = 0;
            // The span is taken while popping, before operate runs, so an exception from operate
            // can be reported with it; si is already on the stack and gets its value afterwards.
            this.popAndPush(si, j, n);
            try
            {
                // A comma yields the flattened argument array itself, so "2 , 3 , 8" reduces to
                // one object[] that a later application flattens into its arguments.
                if (Equals(op, ","))
                    value = args;
                else
                    value = oper.operate(op, args);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message + ": " + tokens.toStringPosition(si.begin, si.end));
            }
            si.value = value;
            return value;
        }
		
		private object[] flatten(object[] args)
		{
            // Nested object[] arguments are inlined in order: [f, [2, 3]] counts 3 and becomes [f,
            // 2, 3].
            int c = count(args);
            object[] res = new object[c];
            append(res, 0, args);
			return res;
		}
		
		private int append(object[] os, int n, object[] args)
		{
            int i = n;
            for (int j = 0; j < args.Length; j++)
            {
                if (args[j] is object[])
                    i = append(os, i, (object[])args[j]);
                else
                {
                    os[i] = args[j];
                    i++;
                }
            }
            return i;
		}
		
		private int count(object[] args)
		{
            int c = 0;
            for (int j = 0; j < args.Length; j++)
            {
                if (args[j] is object[])
                    c += count((object[])args[j]);
                else
                    c++;
            }
			return c;
		}

        public System.Object operate(System.Object op, System.Object[] args)
        {
            return new TreeNode(op, args);
        }

        public void setOper(Operator op)
        {
            oper = op;
        }

		private void popAndPush(StackItem si, int j, int n)
		{
            // Pops indices n down to j + 1, taking end from the top entry and begin from the
            // lowest; with j = -1 and n = 2 it pops [2, +, 3] and spans 0 to 3.
            if (j + 1 <= n)
            {
                n--;
                StackItem sis = (StackItem)stack.pop();
                si.end = sis.end;
                si.begin = sis.begin;
                while (j + 1 <= n)
                {
                    sis = (StackItem)stack.pop();
                    n--;
                    si.begin = sis.begin;
                }
            }
            stack.push(si);
		}
        
        public int getPrecedence(Object obj)
        {
            return 0;
        }

        private int findColapse(string o)
        {
            int j = stack.Length - 1;
            while (j >= 0)
            {
                if (Equals(getValue(j), o))
                {
                    // When a non-operator such as a function name comes before the "(", the
                    // reduction starts one lower so the name joins the group; with no "(" on the
                    // stack the result is -1.
                    int p = j - 1;
                    if (p >= 0 && !isOperant(getValue(p)))
                        return j - 1;
                    else return j;
                }
                j--;
            }
            return j;
        }

        public object getValue()
        {
            StackItem si = (StackItem)stack.get(0);
            return si.value;
        }

        public static void main(string[] args)
        {
            TreeBuilder tb = new TreeBuilder();
            test(tb, "f ( 2 , 3 )", 5);
            test(tb, "f ( 2 , 3 , 8 )", 5);
            test(tb, "( 2 + 3 )", 5);
            test(tb, "( ( 3 ) + ( 5 ) )", -3);
            test(tb, "( + 3 )", -3);
            test(tb, "( 2 + ( ( 3 ) ) )", 5);
            test(tb, "2 + 3", 5);
            test(tb, "( 1 - ( 2 + 3 ) )", -3);
            test(tb, "sin ( 2 + 3 )", -3);
            test(tb, "sin ( + 3 )", -3);
        }

        public static void test(TreeBuilder tb, string s, int n)
        {
            // Each space-separated piece becomes one token.
            string[] v = s.Split(' ');
            Array<System.Object> objs = new Array<System.Object>();
            for (int i = 0; i < v.Length; i++)
                objs.push(v[i]);
            tb.eval(new TokensVector(objs));
            Console.WriteLine(tb.getValue());
        }
        
        public static bool isOperant(object obj)
        {
            return OPERANTS.IndexOf("@" + obj.ToString() + "@") >= 0;
        }
	}
}
