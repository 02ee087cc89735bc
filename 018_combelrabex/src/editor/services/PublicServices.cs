using System;
using System.Collections.Generic;
using System.Web;
using System.Drawing.Drawing2D;
using System.IO;
using System.Drawing.Imaging;
using com.belrabex.javaEditor;
using com.belrabex.system;
using com.belrabex.util;
using com.belrabex.util.type;
using com.belrabex.common;
using com.belrabex.interop;
using com.belrabex.std;

namespace com.belrabex.editor.services
{
	/// <summary>
	/// This class implements the services than can be obtained from a public BELRABEX editor instance.
	/// </summary>
	public class PublicServices : PublicServicesInterface
	{
		private static PublicServices instance;

		/// <summary>
		/// The mathml to text translator.
		/// </summary>
		com.belrabex.interop.MathML2AccessibleText accessible;

		/// <summary>
		/// The mathml to latex translator.
		/// </summary>
		com.belrabex.interop.MathML2Latex translator;

		/// <summary>
		/// Returns an instance of PublicServicesInterface.
		/// </summary>
		/// <returns>An instance of PublicServicesInterface.</returns>
		public static PublicServicesInterface getInstance()
		{
			if (instance == null)
			{
				instance = new PublicServices();
			}
			return instance;
		}

		/// <summary>
		/// Converts a Latex string into a MathML string.
		/// </summary>
		/// <param name="latex">The input string with latex syntax.</param>
		/// <param name="keepLaTeX">Keeps LaTeX if no conversion is available.</param>
			/// <param name="properties">Properties that can change the translation.</param>
		/// <returns>The MathML string.</returns>
		public string latex2mathml(string latex, bool keepLaTeX, Dictionary<string, string> properties)
		{
			MathML2Latex t = getMathML2Latex();
			try
			{
				return t.latex2MathML(latex, keepLaTeX);
			}
			catch (Exception e)
			{
				throw new ServicesException("Error converting from LaTeX to MathML", e);
			}
		}

		/// <summary>
		/// Converts a MathML string into a LaTeX string.
		/// </summary>
		/// <param name="mathml">The input string with MathML syntax.</param>
		/// <param name="keepMathml">Keeps MathML if no conversion is available.</param>
			/// <param name="properties">Properties that can change the translation.</param>
		/// <returns>The LaTeX string.</returns>
		public string mathml2latex(string mathml, bool keepMathml, Dictionary<string, string> properties)
		{
			MathML2Latex t = getMathML2Latex();
			try
			{
				return t.mathML2Latex(mathml, keepMathml);
			}
			catch (Exception e)
			{
				throw new ServicesException("Error converting from MathML to LaTeX", e);
			}
		}


		/// <summary>
		/// Converts a MathML string into accessible text.
		/// </summary>
		/// <param name="mathml">The input mathml string.</param>
		/// <param name="lang">The language to use for the output string.</param>
		/// <param name="properties">Properties that can change the translation.</param>
		/// <returns>Accessible text.</returns>
		public string mathml2accessible(string mathml, string lang, Dictionary<string, string> properties)
		{
			MathML2AccessibleText t = getMathML2AccessibleText();
			try
			{
				return t.mathML2AccessibleText(mathml, lang);

			}
			catch(Exception e)
			{
				throw new ServicesException("Error converting from MathML to accessible text.", e);
			}
		}

		/// <summary>
		/// Converts a string of accessible text into a MathML string.
		/// </summary>
		/// <param name="accessible">The accessible text.</param>
		/// <param name="lang">The language that is being used for the accessible text.</param>
		/// <param name="properties">Properties that can change the translation.</param>
		/// <returns>A string that contains MathML.</returns>
		public string accessible2mathml(string accessible, string lang, Dictionary<string, string> properties)
		{
			MathML2AccessibleText t = getMathML2AccessibleText();
			try
			{
				return t.accessibleText2mathML(accessible, lang);

			}
			catch (Exception e)
			{
				throw new ServicesException("Error converting from accessible text to MathML.", e);
			}
		}

		/// <summary>
		/// Renders the given MathML or LaTeX and generates the corresponding SWF image.
		/// </summary>
		/// <param name="mathml">The MathML code of the formula, or null if you provide latex.</param>
		/// <param name="latex">The LaTeX code of the formula, or null if you provide mathml.</param>
		/// <param name="properties">Properties that can change the rendering process.</param>
		/// <param name="output">OUTPUT parameter for export.</param>
		/// <returns>The SWF image.</returns>
		public byte[] renderSwf(string mathml, string latex, Dictionary<string, string> properties, Dictionary<string, string> output) {
			throw new ServicesException("Service not implemented");
		}

		/// <summary>
		/// Renders the given MathML or LaTeX and generates the corresponding PNG image.
		/// </summary>
		/// <param name="mathml">The MathML code of the formula, or null if you provide latex.</param>
		/// <param name="latex">The LaTeX code of the formula, or null if you provide mathml.</param>
		/// <param name="properties">Properties that can change the rendering process.</param>
		/// <param name="output">OUTPUT parameter for export.</param>
		/// <returns>The PNG image.</returns>
		public byte[] renderPng(string mathml, string latex, Dictionary<string, string> properties, Dictionary<string, string> output)
		{
			if (mathml == null)
			{
				if (latex == null) {
					throw new ServicesException("Missing argument.");
				}
				mathml = latex2mathml(latex, false, null);
			}

			EditorImage image = new EditorImage();
			image.create(1, 1);
			GraphicsContext graphics = image.getGraphics();

			EditorModelInterface editor = EditorModel.getNewInstance();
			editor.setDefaultStyles(editor.getDesiredDefaultStyles());
			editor.setMathML(mathml);
			editor.recalc(graphics);

			int width = editor.getFormulaWidth();
			int height = editor.getFormulaHeight();
			image.create(width, height);
			graphics = image.getGraphics();
			editor.paint(graphics);
			int padding = 4;
			Hash<string> properties2 = Hash<string>.newHash(properties);
			
			string cb = properties2.get("centerbaseline");
			if (cb == null) cb = "true";
			ImageForTest im = image.clipImage(padding, editor.getFormulaBaseline(), cb, 0xffffff);
			MemoryStream stream = new MemoryStream();
			im.bi.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
			return stream.ToArray();
		}

		/// <summary>
		/// Returns the latex parser.
		/// </summary>
		/// <returns>The latex parser.</returns>
		private MathML2Latex getMathML2Latex()
		{
			if (translator == null)
			{
				translator = new MathML2Latex();
			}
			return translator;
		}

		/// <summary>
		/// Returns the accessible parser.
		/// </summary>
		/// <returns>An initialized service.</returns>
		private MathML2AccessibleText getMathML2AccessibleText()
		{
			if (accessible == null) accessible = new MathML2AccessibleText();
			return accessible;
		}
	}
}
