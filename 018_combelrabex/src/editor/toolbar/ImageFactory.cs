/*
 * Builds icon lookups from an XML images definition. getNewInstanceFromXML requires an "images"
 * root element and converts it with ModelFactory.xmlToHash. The constructor then walks the
 * children, parsing "image" and "imageGroup" nodes. Images keyed by src go to one cache and those
 * keyed by mathmlHash go to another. A lookup by src, or by the Md5 of the MathML, returns the
 * cached Image, or on a miss a new uncached Image whose bounds are all -1. Children of a group
 * inherit the group's filePath before they are parsed.
 */
using System;
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class ImageFactory
	{
		public static ImageFactory getNewInstanceFromXML(Xml xmlImageDefinition)
		{
			if (xmlImageDefinition.nodeType != Xml.Element)
			{
				throw new Error("The root node at the images definition is not an Element.");
			}
			if (xmlImageDefinition.nodeName != "images")
			{
				throw new Error("The root node at the image definition is \"" + xmlImageDefinition.nodeName + "\" instead of \"images\".");
			}
			return new ImageFactory(ModelFactory.xmlToHash(xmlImageDefinition));
		}

		private Hash<Image> cachedMathMLImages;
		private Hash<Image> cachedSrcImages;

		public ImageFactory(Hash<Object> imageDefinition)
		{
			cachedMathMLImages = new Hash<Image>();
			cachedSrcImages = new Hash<Image>();
			// Children with any other name are skipped.
			Iterator<Object> it = ((Array<Object>)imageDefinition.get("childs")).iterator();
			while (it.hasNext())
			{
				Hash<Object> el = (Hash<Object>)it.next();
				string name = (string)el.get("name");
				if (name.Equals("imageGroup"))
				{
					this.parseImageGroup(el);
				}
				else if (name.Equals("image"))
				{
					this.parseImage(el);
				}
			}
		}

		private Image createImageFromMathML(string mathml)
		{
			// All bounds are -1, so getWidth and getHeight give 0 for these uncached images.
			return new Image(null, -1, -1, -1, -1, mathml);
		}

		private Image createImageFromSrc(string src)
		{
			return new Image(src, -1, -1, -1, -1, null);
		}

		public Image getImageByMathML(string mathml)
		{	
			// MathML is looked up by its Md5 digest, the same key form that parseImage reads from
			// the mathmlHash attribute.
			Image image = cachedMathMLImages.get(Md5.encode(mathml));
			if (image == null)
			{ 
				return createImageFromMathML(mathml); 
			}
			return image;
		}
		
		public Image getImageBySrc(string src)
		{
			Image image = cachedSrcImages.get(src);
			if (image == null)
			{
				return createImageFromSrc(src);
			}
			return image;
		}
		
		private void parseImage(Hash<Object> node)
		{
			Hash<Object> attrs = (Hash<Object>)node.get("attrs");
			// src takes priority: only an image without src is keyed by mathmlHash, and one with
			// neither attribute is skipped.
			object key = attrs.get("src");
			Hash<Image> imagesCache = cachedSrcImages;
			if (key == null)
			{
				key = attrs.get("mathmlHash");
				imagesCache = cachedMathMLImages;
			}
			if (key != null)
			{
				string tagKey = (string)key;
				object tagFilePath = attrs.get("filePath");
				if (tagFilePath == null)
				{
					throw new Error("Attribute \"filePath\" not found in a \"image\" node.");
				}
				string filePath = (string) tagFilePath;
				object tagBounds = attrs.get("bounds");
				if (tagBounds == null)
				{
					throw new Error("Attribute \"bounds\" not found in a \"image\" node.");
				}
				string bounds = (string) tagBounds;
				// bounds must be four comma-separated integers in the order left,top,right,bottom,
				// as the Image constructor takes them; for example "0,0,16,16".
				Array<string> parts = Std.Split(bounds, ",");
				if(parts.Length != 4)
				{
					throw new Error("Wrong format for bounds \"" + bounds + "\".");
				}
				Image image = new Image(filePath, Std.parseInt(parts[0]), Std.parseInt(parts[1]), Std.parseInt(parts[2]), Std.parseInt(parts[3]), null);
				imagesCache.set(tagKey, image);
			}
		}

		private void parseImageGroup(Hash<Object> node)
		{
			string filePath = (string)((Hash<Object>)node.get("attrs")).get("filePath");
			Iterator<Object> it = ((Array<Object>)node.get("childs")).iterator();
			while (it.hasNext())
			{
				Hash<Object> el = (Hash<Object>)it.next();
				if (string.Equals(el.get("name"), "image"))
				{
					((Hash<Object>)el.get("attrs")).set("filePath", filePath);
					parseImage(el);
				}
			}
		}
		
	}
}
