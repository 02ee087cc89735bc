// The standards control: shows the standards of the selected question(s) and adds or removes them from the custom standards lists and the downloaded sets.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Lorvonia.TTSessionLibrary;
using Loc = MivoRia.My.Resources.Localization;

namespace MivoRia
{
	/// <summary>
	/// Edits go straight into the Standards lists of the selected questions. The control keeps only
	/// lookup lists that mirror its list boxes, and it tells the host about changes through the
	/// three events.
	/// </summary>
	public class MivoRia : UserControl
	{
		public delegate void SaveClickedEventHandler();
		public delegate void StandardAddedEventHandler();
		public delegate void AllStandardsRemovedEventHandler(ArrayList noStandards);

		public event SaveClickedEventHandler SaveClicked;
		public event StandardAddedEventHandler StandardAdded;
		/// <summary>Carries the GUIDs of the selected questions left without any standard.</summary>
		public event AllStandardsRemovedEventHandler AllStandardsRemoved;

		internal ComboBox cboLists = new ComboBox();
		internal ListBox lstAvailable = new ListBox();
		internal TextBox txtStandard = new TextBox();
		internal Button btnAdd = new Button();
		internal Label lblQuestion = new Label();
		internal ListBox lstAssigned = new ListBox();
		internal Button btnRemove = new Button();
		internal Button btnSave = new Button();

		// One entry per list in cboLists: its file and, for a downloaded set, its state code.
		private readonly List<string[]> _lists = new List<string[]>();
		/// <summary>
		/// Kept parallel to lstAvailable.Items: entry i here is the standard shown at row i.
		/// AddStandards relies on this to turn selected row indices into standards.
		/// </summary>
		private readonly List<TTStandard> _available = new List<TTStandard>();
		/// <summary>
		/// Kept parallel to lstAssigned.Items the same way. RemoveStandards maps selected rows
		/// through it.
		/// </summary>
		private readonly List<TTStandard> _assigned = new List<TTStandard>();
		/// <summary>
		/// Replaced as a whole by QuestionSelected and MultipleQuestionsSelected. While it is
		/// empty, adding and removing change nothing.
		/// </summary>
		private List<TTQuestion> _questions = new List<TTQuestion>();

		public MivoRia()
		{
			Size = new Size(709, 300);
			Label lblLists = new Label { Text = Loc.StandardsLists, Location = new Point(8, 8), AutoSize = true };
			cboLists.SetBounds(8, 28, 330, 21);
			cboLists.DropDownStyle = ComboBoxStyle.DropDownList;
			lstAvailable.SetBounds(8, 56, 330, 170);
			lstAvailable.SelectionMode = SelectionMode.MultiExtended;
			lstAvailable.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
			txtStandard.SetBounds(8, 236, 230, 21);
			txtStandard.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			btnAdd.SetBounds(244, 234, 94, 25);
			btnAdd.Text = Loc.AddStandard;
			btnAdd.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			lblQuestion.SetBounds(356, 8, 345, 44);
			lblQuestion.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			lstAssigned.SetBounds(356, 56, 345, 170);
			lstAssigned.SelectionMode = SelectionMode.MultiExtended;
			lstAssigned.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			btnRemove.SetBounds(356, 234, 110, 25);
			btnRemove.Text = Loc.DeleteStandards;
			btnRemove.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			btnSave.SetBounds(611, 266, 90, 25);
			btnSave.Text = Loc.Save;
			btnSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			Controls.AddRange(new Control[] { lblLists, cboLists, lstAvailable, txtStandard, btnAdd, lblQuestion, lstAssigned, btnRemove, btnSave });

			cboLists.SelectedIndexChanged += (s, e) => ShowList();
			btnAdd.Click += (s, e) => AddStandards();
			btnRemove.Click += (s, e) => RemoveStandards();
			// SaveSettings runs before SaveClicked, so the default state is already written when
			// the host reacts.
			btnSave.Click += (s, e) => { SaveSettings(); if (SaveClicked != null) SaveClicked(); };
		}

		/// <summary>Lists the downloaded sets that have a file, then the custom standards files, and opens the default state's set.</summary>
		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			// A failed load is ignored, and the loop below uses whatever g_DownloadedStandards
			// holds afterwards.
			try { Standards.LoadStandardsXML(); }
			catch (Exception) { }
			// Stays 0 when the default state has no file, so the first entry opens.
			int selected = 0;
			foreach (Standards.Standard set in Standards.g_DownloadedStandards)
			{
				string file = Common.g_StandardsPath + "\\" + set.StateCode;
				if (!File.Exists(file)) continue;
				// The index is taken before the Add, so it counts only sets with a file. Example:
				// sets CA, NY, TX where only CA and TX have files and TX is the default: TX
				// becomes entry 1.
				if (string.Equals(set.StateCode, Standards.g_DefaultStandardState, StringComparison.OrdinalIgnoreCase)) selected = _lists.Count;
				// A non-empty second element marks a downloaded set. Custom files get "" below,
				// which SaveSettings checks.
				_lists.Add(new[] { file, set.StateCode });
				cboLists.Items.Add(Standards.StateNameFromAbbrev(set.StateCode));
			}
			if (Directory.Exists(Common.g_CustomStandardsPath))
			{
				foreach (string file in Directory.GetFiles(Common.g_CustomStandardsPath, "*.tps"))
				{
					_lists.Add(new[] { file, "" });
					cboLists.Items.Add(Path.GetFileNameWithoutExtension(file));
				}
			}
			// Setting SelectedIndex raises SelectedIndexChanged, which runs ShowList. With no
			// lists, nothing loads.
			if (cboLists.Items.Count > 0) cboLists.SelectedIndex = selected;
		}

		public void QuestionSelected(TTQuestion q)
		{
			// A fresh list is built each time. A null question leaves the selection empty and the
			// label blank.
			_questions = new List<TTQuestion>();
			if (q != null) _questions.Add(q);
			ShowAssigned();
		}

		public void MultipleQuestionsSelected(List<TTQuestion> questions)
		{
			// The caller's list is copied, so later changes to it do not reach the control.
			_questions = new List<TTQuestion>(questions);
			ShowAssigned();
		}

		public void ToggleStandardEditing(bool enabled)
		{
			// btnSave is not in this chain, so saving stays possible while editing is off.
			cboLists.Enabled = lstAvailable.Enabled = txtStandard.Enabled = btnAdd.Enabled = lstAssigned.Enabled = btnRemove.Enabled = enabled;
		}

		/// <summary>The host closes: the chosen defaults are kept for the next time.</summary>
		public void Close()
		{
			SaveSettings();
		}

		/// <summary>Reads every standard element of the chosen list: its id attribute, its category attribute as the source, its text.</summary>
		private void ShowList()
		{
			_available.Clear();
			lstAvailable.Items.Clear();
			// SelectedIndex is -1 when the combo box is empty.
			if (cboLists.SelectedIndex < 0) return;
			string[] list = _lists[cboLists.SelectedIndex];
			XmlDocument doc = new XmlDocument();
			// With no resolver, the load does not fetch external DTDs or entities.
			doc.XmlResolver = null;
			try { doc.Load(list[0]); }
			catch (XmlException) { return; }
			foreach (XmlNode node in doc.GetElementsByTagName(XMLTags.kStandard))
			{
				XmlAttribute id = node.Attributes[XMLTags.kID];
				XmlAttribute category = node.Attributes[XMLTags.kCategory];
				// A missing id or category becomes "". list[1] gives the state code, which is ""
				// for custom files.
				TTStandard standard = new TTStandard(id == null ? "" : id.Value, node.InnerText.Trim(), category == null ? "" : category.Value, list[1]);
				_available.Add(standard);
				lstAvailable.Items.Add(standard.Text);
			}
		}

		/// <summary>Shows every standard that any of the selected questions holds.</summary>
		private void ShowAssigned()
		{
			_assigned.Clear();
			lstAssigned.Items.Clear();
			lblQuestion.Text = _questions.Count == 1 ? _questions[0].Text : (_questions.Count > 1 ? Loc.MassEditing : "");
			foreach (TTQuestion q in _questions)
			{
				foreach (TTStandard standard in q.Standards)
				{
					// Contains removes duplicates across questions, so a standard held by three
					// questions is listed once.
					if (_assigned.Contains(standard)) continue;
					_assigned.Add(standard);
					lstAssigned.Items.Add(standard.Text);
				}
			}
		}

		/// <summary>Adds the chosen standards, or else the typed text as a custom standard, to each selected question that lacks it.</summary>
		private void AddStandards()
		{
			List<TTStandard> adding = new List<TTStandard>();
			foreach (int i in lstAvailable.SelectedIndices) adding.Add(_available[i]);
			// Typed text is used only when no row is selected. If rows are selected, the text is
			// ignored and stays in the box.
			if (adding.Count == 0 && txtStandard.Text.Trim() != "") adding.Add(new TTStandard("", txtStandard.Text.Trim()));
			bool added = false;
			foreach (TTQuestion q in _questions)
			{
				foreach (TTStandard standard in adding)
				{
					// This check is made per question, so a question that already holds the
					// standard is skipped while the others still get it.
					if (q.Standards.Contains(standard)) continue;
					// Each question gets its own new instance rather than a shared one.
					q.Standards.Add(new TTStandard(standard.ID, standard.Text, standard.Source, standard.State));
					added = true;
				}
			}
			// When nothing was added, the typed text stays and StandardAdded is not raised.
			if (!added) return;
			txtStandard.Clear();
			ShowAssigned();
			if (StandardAdded != null) StandardAdded();
		}

		private void RemoveStandards()
		{
			List<TTStandard> removing = new List<TTStandard>();
			// Because _assigned merges all selected questions, removing a row removes that
			// standard from every selected question that holds an equal one.
			foreach (int i in lstAssigned.SelectedIndices) removing.Add(_assigned[i]);
			if (removing.Count == 0) return;
			ArrayList noStandards = new ArrayList();
			foreach (TTQuestion q in _questions)
			{
				foreach (TTStandard standard in removing) q.Standards.RemoveAll(s => s.Equals(standard));
				// This test runs after the removal, so a question that had no standards to begin
				// with is reported as well. Example: removing the only standard of Q1 puts Q1's
				// GUID in the list.
				if (q.Standards.Count == 0) noStandards.Add(q.GUID);
			}
			ShowAssigned();
			if (noStandards.Count > 0 && AllStandardsRemoved != null) AllStandardsRemoved(noStandards);
		}

		/// <summary>The open downloaded set becomes the default state; the settings file is written.</summary>
		private void SaveSettings()
		{
			// When a custom list is open, the default state is left as it was.
			if (cboLists.SelectedIndex >= 0 && _lists[cboLists.SelectedIndex][1] != "") Standards.g_DefaultStandardState = _lists[cboLists.SelectedIndex][1];
			// Makes sure the folder exists before writing. Nothing happens if it is already there.
			Directory.CreateDirectory(Common.g_StandardsPath);
			Standards.WriteStandardsXML();
		}
	}
}
