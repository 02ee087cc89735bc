using System;
using System.Collections.Generic;

namespace com.belrabex.editor.services
{
    /**
     * This interface contains the services that we consider public.
     */
    public interface PublicServicesInterface {

	    /**
	     * @param latex The formula in latex form.
		 * @param keepLaTeX Do you want to keep the LaTeX code or discard it?
		 * @param properties hashtable containing the properties: some services accept parameters to tweak some operations.
	     * @return The mathml generated or null.
	     */
        String latex2mathml(String latex, bool keepLaTeX, Dictionary<string, string> properties);

	    /**
	     * @param mathml The mathml expression.
		 * @param keepMathml Do you want to keep the Mathml code or discard it?
		 * @param properties hashtable containing the properties: some services accept parameters to tweak some operations.
	     * @return The formula in latex form or null.
	     */
        String mathml2latex(String mathml, bool keepMathml, Dictionary<string, string> properties);

        /**
    * This method gets the swf from the mathml.
    * @param mathml  The mathml of the formula.
    * @param properties other properties of the image, like lineColor, backgroundColor, etc.
    * @return the image in an array of bytes
    */
        byte[] renderSwf(String mathml, String latex, Dictionary<string, string> properties, Dictionary<string, string> output);

	/**
	* This method gets the png image from the mathml.
	* @param mathml The mathml of the formula.
    * @param properties other properties of the image, like lineColor, backgroundColor, etc.
    * @return the image in an array of bytes
	*/
	    byte[] renderPng(String mathml, String latex, Dictionary<string, string> properties, Dictionary<string, string> output);

    /**
     * Generates a accessibility text from a mathml.
     * @param mathml
     * @param lang
     * @param properties
     * @return the accessibility text or null.
     */
        String mathml2accessible(String mathml, String lang, Dictionary<string, string> properties);

        /// <summary>
        /// Reverse of mathml2accessible: builds MathML from spoken text in the given language.
        /// </summary>
        String accessible2mathml(String accessible, String lang, Dictionary<string, string> properties);
    }
}
