namespace com.belrabex.tokens.misc
{
    /**
	 * Implements operators
	 */
    public interface Operator {

		/**
		 * Performs operation. op is the token, and the arguments args.
		 * @param op Token evaluated.
		 * @param args Arguments.
		 * @return
		 */
		object operate(object op, object[] args);
	}

}
