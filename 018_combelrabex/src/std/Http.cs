/*
 * Abstract HTTP client. Callers set headers, parameters and optional post data, then call request,
 * which sends a GET or POST through WebClient. The response body goes to onData, and any
 * exception's message goes to onError, which subclasses supply.
 */
using System;
using System.Net;
using com.belrabex.std;

namespace com.belrabex.std
{
	public abstract class Http {
		public String url;
		String postData;
		Hash<string> headers;
		Hash<string> parameters;

		WebClient c;

		public Http (String url) {
			this.url = url;
			headers = new Hash<string>();
			parameters = new Hash<string>();
		}

		public void request (bool post) {
			try {
				// Parameters are form-encoded even for POST, but there they become the body only
				// when no post data was set.
				String p = formEncode(parameters);

				string address = url;
				c = new WebClient ();
				Iterator<string> h = headers.keys();
				while (h.hasNext()) {
					string k = h.next();
					c.Headers[k] = headers.get(k);
				}
				String answer;
				if (!post) {
					if(p.Length>0)
						address = address+"?"+p;
					answer = c.DownloadString (url+"?"+p);
				} else {
					String q = postData != null ? postData : p;
					answer = c.UploadString (address , q);
				}
				onData (answer);
			} catch (Exception e) {
				// Any failure, HTTP errors raised by WebClient included, reaches onError as its
				// message only; nothing is rethrown.
				onError (e.Message);
			}
		}

		/// <summary>
		/// Joins URL-encoded key=value pairs with &amp; in the Hash's key order; an empty Hash
		/// gives an empty string.
		/// </summary>
		private static String formEncode (Hash<string> parameters) {
			Iterator<string> i = parameters.keys();
			StringBuf b = new StringBuf();
			bool first = true;
			while (i.hasNext()) {
				if (!first) {
					b.add("&");
				} else {
					first = false;
				}
				string k = i.next();
				b.add(StringTools.urlEncode(k));
				b.add("=");
				b.add(StringTools.urlEncode(parameters.get(k)));
			}
			return b.toString();
		}

		public void setHeader (string header, string value) {
			headers.set(header, value);
		}

		public void setParameter (string param, string value) {
			parameters.set(param, value);
		}

		public void setPostData (String data) {
			// One leading CRLF is dropped, so "\r\nabc" is stored as "abc"; a null argument
			// throws.
			if (data.StartsWith("\r\n")) {
				data = data.Substring(2);
			}
			postData = data;
		}
		public abstract void onData (String data);

		public abstract void onError (String msg);
	}
}
