/*
 * Lays out and edits a table stored as a flat, row-major child list, where the cell at row i,
 * column j is child j + i*columnes and files counts rows. onCalc measures columns and rows,
 * positions every cell, then sets the table baseline, in that order. Each step reads arrays the
 * previous one filled. Editing methods insert, delete or replace cells while keeping
 * files*columnes equal to the child count. Selection helpers convert flat local positions into
 * rectangles through getRC. onSerialize maps the table to mtable/mtr/mtd tags and rebuilds the
 * counts from the tags when reading.
 */
using System;
using System.Runtime.Serialization.Formatters.Binary;
using com.belrabex.std;
using com.belrabex.common;
using com.belrabex.editor.formula;
using com.belrabex.editor.formula.box;


namespace com.belrabex.editor.formula.box
{
	public class MatrixBox:SelectableBox
	{
		public int files;
		public int columnes;
		private int halign;
		private int valign;
		private int alignRowNumber;
		private int[] rowalign;
		private int[] columnalign;
		private String s_marge_exterior;
		/// <summary>
		/// Per-column maximum cell width, filled by computeMaxDimensions.
		/// </summary>
		public int[] gruixcolumna;
		/// <summary>
		/// Per-row height (largest ascent plus largest descent); the descent part is summed in
		/// first.
		/// </summary>
		public int[] alturafila;
		public int[] baselinefila;
		public int maxgruixcolumna;
		/// <summary>
		/// Left edge of each column, plus one extra entry for the right edge of the last column.
		/// </summary>
		public int[] xcolumna;
		public int[] yfila;
		public int marge_exterior;
		public String[] columnspacing;
		public String[] rowspacing;

		/// <summary>
		/// Sizing is skipped for an empty table, so the layout arrays keep their previous contents.
		/// </summary>
		public override void onCalc(GraphicsContext gc)
		{
			if (files == 0 || columnes == 0)
				return;
			marge_exterior = Styles.getSize(gc, s_marge_exterior, 0);
			computeMaxDimensions(gc);
			computeCellPositions(gc);
			alignTable(gc);
		}

		
		public void computeMaxDimensions(GraphicsContext gc)
		{
			gruixcolumna = new int[columnes];
			alturafila = new int[files];
			baselinefila = new int[files];
			for (int j = 0; j < columnes; ++j)
				gruixcolumna[j] = 0;
			for (int i = 0; i < files; ++i)
			{
				alturafila[i] = 0;
				baselinefila[i] = 0;
			}
			maxgruixcolumna = 0;
			for (int j = 0; j < columnes; ++j)
			{
				for (int i = 0; i < files; ++i)
				{
					// Example: heights/baselines of 14/10 and 20/6 in one row give a descent of
					// max(4,14)=14 and a baseline of 10, so the row height becomes 24.
					AbstractBox b = getChild(j + i * columnes);
					gruixcolumna[j] = WInteger.max(gruixcolumna[j], b.width);
					alturafila[i] = WInteger.max(alturafila[i], b.height - b.baseline);
					baselinefila[i] = WInteger.max(baselinefila[i], b.baseline);
				}
				maxgruixcolumna = WInteger.max(maxgruixcolumna, gruixcolumna[j]);
			}

			for (int i = 0; i < files; ++i)
				alturafila[i] += baselinefila[i];
		}

		
		public void computeCellPositions(GraphicsContext gc)
		{
			xcolumna = new int[columnes + 1];
			yfila = new int[files + 1];

			// Spacing index j is the gap before column j. The outer edges use columnSpacing(0) and
			// columnSpacing(columnes) plus the outer margin.
			xcolumna[0] = columnSpacing(gc, 0) + marge_exterior;
			for (int j = 1; j < columnes; ++j)
			{
				xcolumna[j] = xcolumna[j - 1] + gruixcolumna[j - 1] + columnSpacing(gc, j);
			}
			xcolumna[columnes] = xcolumna[columnes - 1] + gruixcolumna[columnes - 1];

			yfila[0] = rowSpacing(gc, 0) + marge_exterior;
			for (int i = 1; i < files; ++i)
				yfila[i] = yfila[i - 1] + alturafila[i - 1] + rowSpacing(gc, i);
			yfila[files] = yfila[files - 1] + alturafila[files - 1];

			for (int i = 0; i < files; ++i)
			{
				for (int j = 0; j < columnes; ++j)
				{
					AbstractBox b = getChild(j + i * columnes);
					
					int columnjustify;
					
					// Per-column alignments reuse their last entry for the remaining columns.
					// Without any, halign applies. An unrecognised value leaves b.x unchanged.
					if ((columnalign == null) || (columnalign.Length == 0))
					{
						columnjustify = halign;
					}
					else
					{
						if (j < columnalign.Length)
							columnjustify = columnalign[j];
						else
							columnjustify = columnalign[columnalign.Length - 1];
					}
					if (columnjustify == Styles.CENTER)
						b.x = xcolumna[j] + (int)System.Math.Floor((gruixcolumna[j] - b.width) / (double)2);
					else
						if (columnjustify == Styles.LEFT)
							b.x = xcolumna[j];
						else
							if (columnjustify == Styles.RIGHT)
								b.x = xcolumna[j] + (gruixcolumna[j] - b.width);
					// Aligns each cell's baseline with the row's common baseline.
					b.y = yfila[i] + baselinefila[i] - b.baseline;
				}
			}

			this.width = xcolumna[columnes] + columnSpacing(gc, columnes) + marge_exterior;
			this.height = yfila[files] + rowSpacing(gc, files) + marge_exterior;
		}

		public void alignTable(GraphicsContext gc)
		{
			int y, h, b;
			// When alignRowNumber does not name a row, the whole table is the reference, with its
			// baseline at half its height. Otherwise that row's top, height and baseline are used.
			if (alignRowNumber < 0 || alignRowNumber >= files)
			{
				y = 0;
				h = this.height;
				b = (int)System.Math.Floor(h / (float)2);
			}
			else
			{
				y = yfila[alignRowNumber];
				h = alturafila[alignRowNumber];
				b = baselinefila[alignRowNumber];
			}

			if (valign == Styles.AXIS)
			{
				this.baseline = y + (int)System.Math.Floor(h / (float)2) + gc.getMiddle();
			}
			else
				if (valign == Styles.BASELINE)
				{
					this.baseline = y + b;
				}
				else
					if (valign == Styles.CENTER || valign == Styles.MIDDLE)
					{
						this.baseline = y + (int)System.Math.Floor(h / (float)2) + gc.getMiddle();
					}
					else
						if (valign == Styles.TOP)
						{
							this.baseline = y;
						}
						else
							if (valign == Styles.BOTTOM)
							{
								this.baseline = y + h - 1;
							}
		}
		
		/// <summary>
		/// Edges get 0.2 and interior gaps 0.4 units from gc, unless columnspacing is given. Gap i
		/// uses entry i-1, and the last entry repeats.
		/// </summary>
		private int columnSpacing(GraphicsContext gc, int i)
		{
			if(i == 0 || i == columnes)
				return gc.getLength(0.2);

			if(columnspacing != null && columnspacing.Length > 0)
			{
				int n = columnspacing.Length;
				String s;
				if(i - 1 >= n)
				{
					s = columnspacing[n - 1];
				}
				else
					s = columnspacing[i - 1];
				return Styles.parseSize(gc, s);
			}
			else
				return gc.getLength(0.4);
		}

		/// <summary>
		/// Same scheme as columnSpacing, with 0.125 for edges and 0.25 for interior gaps.
		/// </summary>
		private int rowSpacing(GraphicsContext gc, int i)
		{
			if(i == 0 || i == files)
				return gc.getLength(0.125);

			if(rowspacing != null && rowspacing.Length > 0)
			{
				int n = rowspacing.Length;
				String s;
				if(i - 1 >= n)
				{
					s = rowspacing[n - 1];
				}
				else
					s = rowspacing[i - 1];
				return Styles.parseSize(gc, s);
			}
			else
				return gc.getLength(0.25);
		}
					
		public override void onSerialize(Serializer s)
		{
			s.beginTag(this, Constants.TAG_MTABLE);
			// halign, the outer margin and alignRowNumber are reset on every call, in either mode.
			valign = s.exchangeChoice("align", valign, Styles.mathmlValign, Styles.AXIS);
			columnes = s.exchangeInteger("#columnes", columnes, 0);
			files = s.exchangeInteger("#files", files, 0);
			halign = Styles.CENTER;
			s_marge_exterior = null;
			alignRowNumber = -1;
			if (s.mode == Serializer.WRITE_MODE)
			{
				int f;

				int c = 0;
				for (f = 0; f < files; ++f)
				{
					s.beginTag(this, Constants.TAG_MTR);
					for (int j = 0; j < columnes; ++j)
					{
						s.beginTag(this, Constants.TAG_MTD);
						s.serializeBox(getChild(c++));
						s.endTag(Constants.TAG_MTD);
					}
					s.endTag(Constants.TAG_MTR);
				}
			}
			else
				if (s.mode == Serializer.READ_MODE)
				{
					files = 0;
					// Each mtr adds a row and restarts the column count, so columnes ends up as
					// the cell count of the last row read.
					while (s.beginQTag(this, Constants.TAG_MTR))
					{
						++files;
						columnes = 0;
						while (s.beginQTag(this, Constants.TAG_MTD))
						{
							++columnes;
							s.serializeChildren(this);
							s.endTag(Constants.TAG_MTD);
						}
						s.endTag(Constants.TAG_MTR);
					}
				}
			s.endTag(Constants.TAG_MTABLE);
		}
		
		public override AbstractBox cloneBox()
		{
			MatrixBox clon = new MatrixBox();
			onCloneBox(clon);
			return clon;
		}
		
		public void insertRow(int i, int n)
		{
			// All n*columnes empty cells are inserted at the same index, the first cell of row i.
			files += n;
			int N = columnes * n;
			for (int j = 0; j < N; ++j)
			{
				insertBox(i * columnes, new TokensBox());
			}
		}

		public void insertColumn(int j, int n)
		{
			// columnes is increased first, so i*columnes+j+k addresses the widened layout.
			// Example: a 2x2 table with one column inserted at 1 gets new cells at indices 1 and
			// 4.
			columnes += n;
			for (int i = 0; i < files; ++i)
			{
				for (int k = 0; k < n; ++k)
				{
					insertBox(i * columnes + j + k, new TokensBox());
				}
			}
		}

		public void deleteRow(int i, int n)
		{
			// The last remaining row is never removed.
			if (files == 1)
				return;
			files -= n;
			delete(i * columnes, n * columnes);
		}

		public void deleteColumn(int j, int m)
		{
			// Refuses to remove every column. columnes is reduced first because earlier rows have
			// already shrunk: in a 2x3 table, deleting column 1 removes index 1, then index 3.
			if (columnes == 1 || m >= columnes)
				return;
			columnes -= m;
			for (int i = 0; i < files; ++i)
			{
				delete(i * columnes + j, m);
			}
		}
		
		/// <summary>
		/// Walks up from the box at position c to the enclosing MatrixBox, keeping the child index
		/// just below it as the cell index. Returns {matrix, row, column}, or null outside any
		/// matrix.
		/// </summary>
		public static object[] findMatrix(AbstractBox top, int c)
		{
			BoxPosition pos = BoxUtils.findBoxPosition(top, c);
			AbstractBox cbox = pos.b;
			int cpos = 0;
			while (cbox != null)
			{
				if (cbox is MatrixBox)
					break;
				cpos = cbox.childPos;
				cbox = cbox.getParent();
			}
			if (cbox != null)
			{
				MatrixBox mb = (MatrixBox)cbox;
				int j = cpos % mb.columnes;
				int i = (int) System.Math.Floor(cpos / (float) mb.columnes);
				object[] r = new object[3];
				r[0] = mb;
				r[1] = i;
				r[2] = j;
				return r;
			}
			else
				return null;
		}

		public AbstractBox getCell(int i, int j)
		{
			return getChild(i * columnes + j);
		}

		/// <summary>
		/// One position before each cell plus one after the last.
		/// </summary>
		public override int getLocalPositions()
		{
			return getCount() + 1;
		}

		public override int getLocalPositionsBefore(int child)
		{
			return child + 1;
		}

		public override AbstractSelection getSelection(int x0, int x1, AbstractSelection left, AbstractSelection right)
		{
			return MatrixSelection.newMatrixSelection0(this, x0, x1, 0, left, right);
		}

		public override Array<Rectangle> getSelectionRectangles(int x0, int x1)
		{
			Array<Rectangle> V = new Array<Rectangle>();
			AbstractBox[] R = getSortedSelectionBoxLimits(x0, x1);
			AbstractBox b1 = R[0], b2 = R[1];
			V.push(Rectangle.newRectangle0(b1.x, b1.y, b2.x - b1.x + b2.width, b2.y - b1.y + b2.height));
			return V;
		}

		/// <summary>
		/// Returns {column, row}, in that order. Example: 3 columns, n=7 gives {1, 2}.
		/// </summary>
		public int[] getRC(int n)
		{
			int[] R = new int[2];
			R[0] = n % columnes;
			R[1] = (int)System.Math.Floor((n / (float)columnes));
			return R;
		}

		/// <summary>
		/// The first corner is the cell at x0, or the last cell when x0 is at the end. The second
		/// is the cell before x1, or cell 0 when x1 is 0. If x1 is out of range, the array holds
		/// two nulls.
		/// </summary>
		public AbstractBox[] getSelectionBoxLimits(int x0, int x1)
		{
			AbstractBox a;
			AbstractBox[] R = new AbstractBox[2];
			if (x1 > getCount())
			{
				return R;
			}
			if (x0 < getCount())
			{
				a = getChild(x0);
			}
			else
			{
				a = getChild(x0 - 1);
			}
			AbstractBox b;
			if (x1 > 0)
			{
				b = getChild(x1 - 1);
			}
			else
			{
				b = getChild(x1);
			}
			R[0] = a;
			R[1] = b;
			return R;
		}

		/// <summary>
		///get limits of a selection and sort them </summary>
		public AbstractBox[] getSortedSelectionBoxLimits(int x0, int x1)
		{
			// Only columns are swapped, turning the two corners into top-left and bottom-right.
			// Example: 3 columns, corners 2 (row 0, col 2) and 3 (row 1, col 0) become cell(0,0)
			// and cell(1,2).
			AbstractBox[] R = getSelectionBoxLimits(x0, x1);
			if (R.Length < 2)
			{
				return R;
			}
			int[] rc1 = getRC(R[0].childPos);
			int[] rc2 = getRC(R[1].childPos);
			if (rc1[0] > rc2[0])
			{
				R[0] = getCell(rc1[1], rc2[0]);
				R[1] = getCell(rc2[1], rc1[0]);
			}
			return R;
		}


		public AbstractBox getSelectionBox(int x0, int x1)
		{
			AbstractBox[] R = getSortedSelectionBoxLimits(x0, x1);

			int[] rc1 = getRC(R[0].childPos);
			int[] rc2 = getRC(R[1].childPos);

			MatrixBox mb = new MatrixBox();
			BoxUtils.initBox(mb);
			mb.files = rc2[1] - rc1[1] + 1;
			mb.columnes = rc2[0] - rc1[0] + 1;

			int j;
			for (int i = 0; i < mb.files; ++i)
			{
				for (j = 0; j < mb.columnes; ++j)
				{
					AbstractBox b = getCell(i + rc1[1], j + rc1[0]);
					mb.appendBox(b.cloneBox());
				}
			}
			BoxUtils.copyStyles(this, mb);
			return mb;
		}
		
		/// <summary>
		/// Returns -1 when nothing was done, -2 after deleting columns, -3 after deleting rows, or
		/// x1 after clearing the cells. Whole columns or rows are removed when the selection is
		/// empty or mode is set, and when it spans every row (mode not 2) or every column (mode not
		/// 1). Before an insertion, -1 is returned instead, leaving the structure in place.
		/// </summary>
		public int deleteFromPositions(int x0, int x1, int mode, bool beforeInsert)
		{
			AbstractBox[] R = getSortedSelectionBoxLimits(x0, x1);

			int[] rc1 = getRC(R[0].childPos);
			int[] rc2 = getRC(R[1].childPos);

			int nc = rc2[0] - rc1[0] + 1;
			int nf = rc2[1] - rc1[1] + 1;

			bool allempty = isSelectionEmpty(rc1, rc2);
			if (allempty || mode != 0)
			{
				if (mode != 2 && rc1[1] == 0 && rc2[1] == files - 1)
				{
					if (beforeInsert)
					{
						return -1;
					}
					deleteColumn(rc1[0], nc);
					return -2;
				}
				if (mode != 1 && rc1[0] == 0 && rc2[0] == columnes - 1)
				{
					if (beforeInsert)
					{
						return -1;
					}
					deleteRow(rc1[1], nf);
					return -3;
				}
			}

			if (allempty)
				return -1;
			for (int i = 0; i < nc; ++i)
			{
				for (int j = 0; j < nf; ++j)
				{
					AbstractBox b = getCell(j + rc1[1], i + rc1[0]);
					replace(b.childPos, new TokensBox());
				}
			}
			return x1;
		}

		/// <summary>
		/// Mode 1 with matching row count inserts b's columns at column x0. Mode 2 with matching
		/// column count inserts b's rows at row x1/columnes. The selection end is then widened over
		/// the new cells. b's cells are placed from the selection's top-left corner without
		/// cloning, and any that fall outside the table are dropped.
		/// </summary>
		public int insertSubmatrix(int x0, int x1, int mode, MatrixBox b)
		{
			if (mode == 1)
			{
				if (b.files == files)
				{
					insertColumn(x0, b.columnes);
					x1 = columnes * (files - 1) + x0 + b.columnes;
				}
			}
			if (mode == 2)
			{
				if (b.columnes == columnes)
				{
					int n = (int) System.Math.Floor((float)x1 / (float) b.columnes);
					insertRow(n, b.files);
					x1 = columnes * (n + b.files);
				}
			}

			AbstractBox[] R = getSortedSelectionBoxLimits(x0, x1);

			int[] rc1 = getRC(R[0].childPos);

			for (int j = 0; j < b.columnes; ++j)
			{
				for (int i = 0; i < b.files; ++i)
				{
					int I, J;
					AbstractBox xb = b.getCell(i, j);
					J = j + rc1[0];
					I = i + rc1[1];
					if (J < columnes && I < files)
					{
						replace(I * columnes + J, xb);
					}
				}
			}
			return x1;
		}
		
		/// <summary>
		/// A cell blocks emptiness only if it is a TokensBox with children; other cell types count
		/// as empty.
		/// </summary>
		private bool isSelectionEmpty(int[] c1, int[] c2)
		{
			int nc = c2[0] - c1[0] + 1, nf = c2[1] - c1[1] + 1;
			for (int j = 0; j < nc; ++j)
			{
				for (int i = 0; i < nf; ++i)
				{
					AbstractBox b = getCell(i + c1[1], j + c1[0]);
					if (b is TokensBox && b.getCount() != 0)
					{
						return false;
					}
				}
			}
			return true;
		}

		public MatrixSelection selectRow(int i, int n)
		{
			int x0 = i * columnes;
			int x1 = x0 + (n) * columnes;
			return com.belrabex.editor.formula.box.MatrixSelection.newMatrixSelection0(this, x0, x1, 2, null, null);
		}

		/// <summary>
		/// x1 is the position just after the last-row cell of column j+m-1. With m of 0 the
		/// selection is collapsed.
		/// </summary>
		public MatrixSelection selectColumn(int j, int m)
		{
			int i0 = j;
			int i1;
			if (m > 0)
				i1 = columnes * (files - 1) + j + m;
			else
				i1 = i0;
			return com.belrabex.editor.formula.box.MatrixSelection.newMatrixSelection0(this, i0, i1, 1, null, null);
		}
		
		public AbstractBox newBox(int rows, int columns)
		{
			MatrixBox b = new MatrixBox();
			BoxUtils.initBox(b);
			b.files = rows;
			b.columnes = columns;
			for (int i = 0; i < b.columnes * b.files; ++i)
			{
				b.appendBox(new TokensBox());
			}
			return b;
		}

		/// <summary>
		/// Valid only after computeMaxDimensions has filled gruixcolumna.
		/// </summary>
		public override int getStretchyWidth(int pos)
		{
			return this.gruixcolumna[pos % this.columnes];
		}
	}
}
