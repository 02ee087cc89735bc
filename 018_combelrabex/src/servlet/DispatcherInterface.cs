/*
 * Handles one ASP.NET request and exposes a usage count and a first-request timestamp.
 */
using System.Web;

namespace com.belrabex.servlet
{
	public interface DispatcherInterface
	{
		int getUsageCounter();
		void countUsage();

		long getFirstRequestTimestamp();

		void processRequest(HttpRequest request, HttpResponse response);
	}
}
