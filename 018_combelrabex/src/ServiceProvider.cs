/*
 * Runs services chosen by name. Only "mathml2internal" is handled: it loads a class by name,
 * builds it with no arguments and passes the "mml" parameter to its toInternal method. The answer
 * goes to the listener; any other name returns without calling the listener.
 */
using System;
using com.belrabex.std;

public class ServiceProvider {
	public static void callService (string serviceName, Hash<string> parameters, ServiceProviderListener listener) {
		if (serviceName == "mathml2internal") {
			System.Type type = com.belrabex.std.Type.resolveClass("com.belrabex.editor.formula.services.MathMLToInternalService");
			object service = com.belrabex.std.Type.createInstance(type, new com.belrabex.std.Array<object>());
			object method = Reflect.field(service, "toInternal");
			com.belrabex.std.Array<object> args = new com.belrabex.std.Array<object>();
			args.push(parameters.get("mml"));
			string answer = (string) Reflect.callMethod(service, method, args);
			listener.serviceAnswerReceived(serviceName, parameters, answer);
		}
	}

	/// <summary>
	/// Registers the object's type so that Type.resolveClass can fall back to searching that type's
	/// assembly when a plain name lookup fails.
	/// </summary>
	public static void addObject(object obj) {
		com.belrabex.std.Type.addType(obj.GetType());
	}
}
