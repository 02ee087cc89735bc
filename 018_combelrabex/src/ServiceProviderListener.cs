/// <summary>
/// Callback that receives a named service's answer string together with a hash of string
/// parameters.
/// </summary>
public interface ServiceProviderListener
{
    void serviceAnswerReceived(string serviceName, com.belrabex.std.Hash<string> parameters, string answer);
}
