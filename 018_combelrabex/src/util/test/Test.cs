/*
 * A test with an identifier whose test method receives an Assertions object.
 */
namespace com.belrabex.util.test
{
    public interface Test {

		string getId();
		void setId(string id);
		void test(Assertions ass);
	}
}
