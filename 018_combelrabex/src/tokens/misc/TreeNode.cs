/*
 * An operator with its arguments, printed as op(arg,arg) from each argument's ToString, so nested
 * nodes print recursively, e.g. +(2,3) or app(f,2,3).
 */
namespace com.belrabex.tokens.misc
{
	using System;
	using com.belrabex.std;
	
	public class TreeNode
	{
		private object op;
		private object[] args;

        public TreeNode()
        {
            
        }

        public TreeNode(Object op, Object[] args)
        {
            this.op = op;
            this.args = new Object[args.Length];
            // Element references are copied into a new array, so later writes to the caller's
            // array do not reach this node.
            Array.Copy(args, 0, this.args, 0, args.Length);
        }

        public override String ToString()
        {
            StringBuf str = new StringBuf();
            str.add(op);
            str.add("(");
            for (int i = 0; i < args.Length; i++)
            {
                if (i > 0)
                    str.add(",");
                str.add(args[i].ToString());
            }
            str.add(")");
            return str.ToString();
        }
	}
}
