/*
 * Ordered list of the toolbar sections in one tab. Sections keep insertion order and are fetched
 * by zero-based index.
 */
using com.belrabex.std;

namespace com.belrabex.editor.toolbar
{
	public class Panel
	{
		private Array<Section> sections;

		public Panel()
		{
			sections = new Array<Section>();
		}

		public void addSection(Section section)
		{
			sections.push(section);
		}

		public int getNumberOfSections()
		{
			return sections.Length;
		}

		public Section getSection(int sectionIndex)
		{
			return sections[sectionIndex];
		}
	}
}
