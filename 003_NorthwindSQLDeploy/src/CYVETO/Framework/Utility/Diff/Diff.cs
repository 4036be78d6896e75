/*
 * Computes the differences between two object arrays and returns them as a read-only list of
 * hunks. Diff.Differences is the entry point. DiffEngine gives each distinct element an
 * equivalence code shared by both arrays and sets aside elements that cannot help matching. It
 * then runs a recursive middle-snake search that sets per-line changed flags, slides change
 * boundaries, and chains the changed runs into Change records. NormalAnalyzer handles that chain
 * one record at a time, turning each into a Difference holding its type, ranges and copied
 * elements. Elements are matched through a Hashtable, so by Equals and GetHashCode.
 */
using System;
using System.Collections;
using CYVETO.Framework.Utility.Diff;

namespace CYVETO.Framework.Utility.Diff
{
	/// <summary>
	/// This class is used to find the differences between 2 objects.
	/// Those objects are not necessary strings. 
	/// The differences are calculated according to GNU diff.
	/// </summary>
	public class Diff
	{
		/// <summary>
		/// Constructor by defaults options returns DiffCollection which minimise
		/// the number of lines to change
		/// </summary>
		public Diff()
		{
		}

		/// <summary>
		/// Constructor with defined options
		/// </summary>
		/// <param name="operations">DiffOptions</param>
		public Diff(DiffOptions operations)
		{
		}
		
		/// <summary>
		/// Calculate differences between 2 objects.
		/// The algorithm is taken from GNU diff. 
		/// It only works with minimal diff option. 
		/// So using it with expand-tabs will not work correctly.
		/// </summary>
		/// <param name="a">First Object</param>
		/// <param name="b">Second Object</param>
		/// <returns>DiffCollection</returns>
		public DiffCollection Differences(object[] a, object[] b)
		{
			// Compare() uses the forward builder, so the chain starts with the earliest change,
			// and the collection keeps that order.
			DiffEngine d=new DiffEngine(a,b);
			DiffEngine.Change script=d.Compare();
			// The analyzer keeps its own references to a and b so it can copy the changed elements
			// out of them.
			DiffAnalyzer di=new NormalAnalyzer(a,b);			
			return di.print_script(script);
		}

	}//Diff class

	/// <summary>
	/// This class is the base class used to prepare
	/// the differences found between two objects
	/// in order to be readable.
	/// </summary>
	public abstract class DiffAnalyzer
	{
		/// <summary>
		/// First object to be compared.
		/// </summary>
		protected object[] file0;
		/// <summary>
		/// Second Object to be compared.
		/// </summary>
		protected object[] file1;
		/// <summary>
		/// Indicates the index of the first difference for the 
		/// first object.
		/// </summary>
		protected int first0;
		/// <summary>
		/// Indicates the index of the last difference for the
		/// first object.
		/// </summary>
		protected int last0;
		/// <summary>
		/// Indicates the index of the first difference for the 
		/// second object.
		/// </summary>
		protected int first1;
		/// <summary>
		/// Indicates the index of the last difference for the 
		/// second object.
		/// </summary>
		protected int last1;
		/// <summary>
		/// Number of deleted differences
		/// </summary>
		protected int deletes;
		/// <summary>
		/// Number of inserted differences
		/// </summary>
		protected int inserts;
		/// <summary>
		/// Ignore value.
		/// </summary>
		protected object ignore=null;

		/// <summary>
		/// Turns one hunk of the edit script into a Difference.
		/// </summary>
		/// <returns>Difference</returns>
		protected abstract Difference print_hunk(DiffEngine.Change hunk);
		
		
		/// <summary>
		/// Constructor.
		/// </summary>
		protected DiffAnalyzer(object[] a,object[] b)
		{
			// Only references are stored; print_hunk reads the arrays later, so changing them
			// before print_script changes the copied values.
			file0=a;
			file1=b;
		}
		
		/// <summary>
		/// Walks the edit script and collects a Difference for each hunk.
		/// </summary>
		/// <returns>DiffOutput</returns>
		public DiffCollection print_script(DiffEngine.Change script)
		{
			DiffEngine.Change next=script;
			DiffCollection output=new DiffCollection();
			while(next!=null)
			{
				DiffEngine.Change thisy=next;
				DiffEngine.Change t=hunkfun(next);
				next=t.link;
				// Cuts the chain right after the current record so that analyze_hunk, which
				// follows link to the end, sees only this record. Example: for A then B then C, A
				// is analyzed with A.link null, then A.link is set back to B and the loop
				// continues with B.
				t.link=null;
				output.Add(print_hunk(thisy));
				t.link=next;
			}
			return output;
		}
		
		/// <summary>
		/// Used to read blocks of script in case of output_1_ or output_1 
		/// difference method.
		/// </summary>
		protected DiffEngine.Change hunkfun(DiffEngine.Change hunk)
		{
			// Returning the record itself makes every hunk a single Change, so print_script cuts
			// the chain directly after it.
			return hunk;
		}

		/// <summary>
		/// Prepare hunk to be more redable
		/// </summary>
		protected void analyze_hunk(DiffEngine.Change hunk)
		{
			int f0=0,l0=0,f1=0,l1=0,show_from=0,show_to=0;
			int i;
			// With ignore null, trivial starts true, so deletes and inserts end up as the summed
			// deleted and inserted counts of the chain.
			bool trivial=ignore==null;
			
			show_from=show_to=0;
			
			// The first record fixes the start lines and the last record in the chain fixes the
			// ends, as line plus count minus one, so an empty side ends one line before it starts.
			// Example: line0 3, deleted 2, line1 3, inserted 0 gives first0 3, last0 4, first1 3,
			// last1 2.
			f0=hunk.line0;
			f1=hunk.line1;
			
			DiffEngine.Change next;
			for(next=hunk;next!=null;next=next.link)
			{
				l0=next.line0+next.deleted-1;
				l1=next.line1+next.inserted-1;
				show_from+=next.deleted;
				show_to+=next.inserted;
				for(i=next.line0;i<=l0 && !trivial;i++)
				{
					trivial=true;
				}
				for(i=next.line1;i<=l1 && !trivial;i++)
				{
					trivial=true;
				}
			}
			first0=f0;
			last0=l0;
			first1=f1;
			last1=l1;
			
			if(!trivial)
				show_from=show_to=0;
			
			deletes=show_from;
			inserts=show_to;
		}

		/// <summary>
		/// Print header if needed
		/// </summary>
		protected void print_header(string filea,string fileb)
		{
		}
		
		/// <summary>
		/// Return is the hunk represents an added, remove or change difference.
		/// </summary>
		/// <returns>DifferenceTypes</returns>
		public static DifferenceTypes change_letter(int inserts,int deletes)
		{
			// Example: inserts 0 and deletes 2 gives Deleted; inserts 3 and deletes 0 gives Added;
			// both nonzero gives Changed. Both zero would give Deleted, but print_hunk returns
			// before calling this in that case.
			if(inserts == 0)
				return DifferenceTypes.Deleted;
			else
				if (deletes == 0)
				return DifferenceTypes.Added;
			else
				return DifferenceTypes.Changed;
		}
	}//DiffAnalyzer class

	/// <summary>
	/// Analyzer producing one Difference per hunk.
	/// </summary>
	class NormalAnalyzer:DiffAnalyzer
	{
		/// <summary>
		/// Constructor
		/// </summary>
		internal NormalAnalyzer(object[] a,object[] b):base(a,b)
		{
		}
		/// <summary>
		/// Builds the Difference for one hunk.
		/// </summary>
		/// <returns>Difference objet</returns>
		protected override Difference print_hunk(DiffEngine.Change hunk)
		{
			int i;
		    /* Determine range of line numbers involved in each file.  */
			analyze_hunk (hunk);
		    // Returns null for a hunk with no lines on either side, and print_script adds whatever
		    // is returned, null included.
		    if (deletes==0 && inserts==0)
				return null;

			DifferenceTypes t=DiffAnalyzer.change_letter(inserts,deletes);
			// The array sizes come from the ranges. The empty side has last one below first, which
			// gives length 0, and its copy loop is skipped. Example: first0 3, last0 4 gives two
			// slots; first1 3, last1 2 gives none.
			object[] diff0=new object[last0-first0+1];
			object[] diff1=new object[last1-first1+1];
			
		    /* Copy the lines from the first file.  */
			if (deletes!=0)
				for (i = first0; i <= last0; i++)
				{
					// Indices are shifted so slot 0 holds the first changed element.
					diff0[i-first0]=file0[i];
				}
		    /* Copy the lines from the second file.  */
			if (inserts!=0)
				for (i = first1; i <= last1; i++)
				{
					diff1[i-first1]=file1[i];
				}
			// The inclusive ranges are converted by SetRange inside the Difference constructor.
			return new Difference(t,first0,last0,first1,last1,diff0,diff1);
		}
	}//NormalAnalyzer class

	/// <summary>
	/// Collections of Difference
	/// </summary>
	public class DiffCollection : System.Collections.ReadOnlyCollectionBase
	{

		/// <summary>
		/// Because the constructor, Add and Remove are internal, code outside this assembly can
		/// only read the collection.
		/// </summary>
		internal DiffCollection()
		{
		}
		/// <summary>
		/// Overrides the default item in the collection to have the
		/// Difference object returned instead of an object type
		/// </summary>
		public Difference this[int index]
		{
			get
			{
				// Casts on the way out; entries are whatever Add received, which is null when
				// print_hunk returned null.
				return (Difference)InnerList[index];
			}
		}

		/// <summary>
		/// Adds a Difference object to the collection
		/// </summary>
		internal int Add(Difference change)
		{
			return InnerList.Add(change);
		}

		/// <summary>
		/// Removes a Difference object from the collection
		/// </summary>
		internal void Remove(Difference change)
		{
			InnerList.Remove(change);
		}
	} //DiffCollection class

	/// <summary>
	///		Kind of a difference
	/// </summary>	
	public enum DifferenceTypes
	{
		/// <summary>
		/// Correspond to delete lines
		/// on source file
		/// </summary>
		Deleted,
		/// <summary>
		/// Correspond to added lines on
		/// source file
		/// </summary>
		Added,
		/// <summary>
		/// Correspond to changed lines
		/// </summary>
		Changed
	}

	/// <summary>
	/// This class is used to store the difference
	/// analyzed by the DiffAnalyzer class.
	/// </summary>
	public class Difference
	{
		/// <summary>
		/// Each index and length pair is produced by SetRange, not copied from the analyzer's first
		/// and last values.
		/// </summary>
		private int _index1;
		private int _index2;
		private int _length1;
		private int _length2;
		private DifferenceTypes _diffType;
		/// <summary>
		/// The element arrays copied by NormalAnalyzer; Value1 and Value2 return these same arrays.
		/// </summary>
		private object[] _file1;
		private object[] _file2;

		internal Difference(DifferenceTypes type,int first0,int last0,int first1,int last1,object[] file1,object[] file2)
		{			
			_diffType=type;
			SetRange(first0,last0,out _index1,out _length1);
			SetRange(first1,last1,out _index2,out _length2);
			_file1=file1;
			_file2=file2;
		}
		/// <summary>
		/// Index of the first difference for the file1
		/// </summary>
		public int Index1{get{return _index1;}}
		/// <summary>
		/// Index of the first difference for the file2
		/// </summary>
		public int Index2{get{return _index2;}}
		/// <summary>
		/// Number of line different for the file1
		/// </summary>
		public int Length1{get{return _length1;}}
		/// <summary>
		/// Number of line different for the file2
		/// </summary>
		public int Length2{get{return _length2;}}
		/// <summary>
		/// Define the type of difference:
		/// added, removed or changed
		/// </summary>
		public DifferenceTypes DifferenceType{get{return _diffType;}}
		/// <summary>
		/// Contains difference for file1
		/// </summary>
		public object[] Value1{get{return _file1;}}
		/// <summary>
		/// Contains difference for file2
		/// </summary>
		public object[] Value2{get{return _file2;}}

		/// <summary>
		/// Used to rearrange index and length
		/// for each difference
		/// </summary>
		private void SetRange(int a,int b,out int index,out int length)
		{
			// The index is the array position of the first element and the length counts the
			// elements. Example: a 3, b 4 gives index 3, length 2. An empty side with a 3, b 2
			// gives index 3, length 0. Equal a and b give index a, length 1.
			if(++b>a)
			{
				index=a;
				length=b-a;
			}
			else
			{
				index=b;
				length=0;
			}
		}
	}//Difference class

	/// <summary>
	/// The main part: make a Change with 
	/// all undiscarded lines of both files
	/// </summary>
	public partial class DiffEngine
	{
		#region New types

		/// <summary>
		/// Builds the edit script with the last change first.
		/// </summary>
		internal class ReverseScript: DiffEngine.ScriptBuilder
		{
			public DiffEngine.Change build_script(
				bool[] changed0,int len0,
				bool[] changed1,int len1)
			{
				DiffEngine.Change script = null;
				int i0,i1;
				for(i0=0,i1=0;i0<len0 || i1 <len1;i0++,i1++)
				{
					if(changed0[1+i0] || changed1[1+i1])
					{					
						int line0;
						int line1;
						line0 = i0;
						line1 = i1;
					    while (changed0[1+i0])
							i0++;
						while (changed1[1+i1])
							i1++;
						// line0 and line1 are where the run started in each file, and the counts
						// are how far each index moved past them.
						script = new DiffEngine.Change(line0,line1,i0-line0,i1-line1,script);
					}
				}
			    return script;
			}
		}//ReverseScript

		/// <summary>
		/// Builds the edit script with the first change first.
		/// </summary>
		internal class ForwardScript: DiffEngine.ScriptBuilder
		{
			public DiffEngine.Change build_script(
				bool[] changed0,int len0,
				bool[] changed1,int len1)
			{
				DiffEngine.Change script = null;
				int i0, i1; 

				// Walks from the end. Slot i of a flag array stands for line i minus 1, so the
				// loop starts at the last line's slot and stops at the false slot 0. Prepending
				// while walking backwards leaves the earliest change first.
				for (i0 = len0, i1 = len1; i0 >=0 || i1 >=0; i0--, i1--)
					if (changed0[i0] || changed1[i1])
				{
					int line0 = i0, line1 = i1;

					while (changed0[i0])
						i0--;
					while (changed1[i1])
						i1--;
					script = new DiffEngine.Change(i0, i1, line0-i0, line1-i1, script);
				}
			    return script;
			}
		}//ForwardScript 
 
		#endregion New Types

		#region Constants
		/*
		 * Turn on heuristic that tries to detect input
		 * that changes an unreasonable number of lines.
		 */
		internal const bool heuristic = false;
		/*
		 * Turn off heuristic that eliminates unmatched lines
		 * that are identical (they can never match).
		 */
		internal const bool no_discards = false;
		#endregion

		#region Variables Area
		/*
		 * Vectors being compared.
		 * Those variables are just a copy of file_data[0].undiscarded
		 * or file_data[1].undiscarded
		 */
		private int[] xvec;
		/// <summary>
		/// Both vectors hold the equivalence codes of undiscarded lines only, so positions used by
		/// diag and compareseq are compact and are mapped back through realindexes.
		/// </summary>
		private int[] yvec;
		/*
		 * Vectors for the forward and backward searches.
		 */
		private int[] fdiag;
		/// <summary>
		/// Indexed by diagonal k, equal to x minus y, plus the offset. fdiag holds the furthest x
		/// the forward search has reached on each diagonal, and bdiag the smallest x reached
		/// backward. Both exist only during one Compare call.
		/// </summary>
		private int[] bdiag;
		/// <summary>
		/// Both offsets are the compacted length of file 1 plus 1, so the lowest diagonal minus one
		/// lands at index 0.
		/// </summary>
		private int fdiagoff;
		private int bdiagoff;
		/// <summary>
		/// Written by diag and read by compareseq directly after each diag call.
		/// </summary>
		private int cost;

		/// <summary>
		/// Slot 0 holds the first array and slot 1 the second; both take their codes from the same
		/// equiv_max counter.
		/// </summary>
		private readonly file_data[] filevec = new file_data[2];
        /*
		 * Next equivalence code to hand out.
		 */
		internal int equiv_max = 1;
		/*
		 * When set, boundaries of changes are not shifted.
		 */
		private bool inhibit=false;

		#endregion

		#region Common variables

		/// <summary>
		/// Shared by every engine; the builders have no fields, so sharing them carries no state
		/// between instances.
		/// </summary>
		internal static ScriptBuilder forwardScript = new ForwardScript();
		internal static ScriptBuilder reverseScript = new ReverseScript();
	
		#endregion Common variables

		#region Local classes
		/**
		 * One change of the script for comparing two files
		 */
		public class Change
		{
			/** previous or next edit command */
			public Change link;
			/** # lines of file 1 changed here. */
			public readonly int inserted;
			/** # lines of file 0 changed here. */
			public readonly int deleted;
			/** Line number of 1st deleted line. */
			public readonly int line0;
			/** Line number of 1st inserted line. */
			public readonly int line1;
			/// <summary>
			/// The old head becomes link, so each new record is prepended. The parameters take
			/// deleted before inserted, while the fields are declared the other way round.
			/// </summary>
			public Change(int line0, int line1, int deleted, int inserted, Change old)
			{
				this.line0 = line0;
				this.line1 = line1;
				this.inserted = inserted;
				this.deleted = deleted;
				this.link = old;
			}
		}//Change class

		/**
		 * Data on one input file being compared.
		 * realindexes[] is an array of indexes mapping EQUIV entries to actual file lines.
		 */
		private partial class file_data
		{
			/** # of elem in equivs[] */
			internal int buffered_lines;
			/** Vector, indexed by line number, containing an equivalence code for
			    each line.  It is this vector that is actually compared with that
			    of another file to generate differences.*/
			private int[] equivs;
			/** Vector, like the previous one except that
			    the elements for discarded lines have been squeezed out. */
			internal int[] undiscarded;
			/** Vector mapping virtual line numbers
			 *  (not counting discarded lines) to real ones.  */
			internal int[] realindexes;
			/** Total number of nondiscarded lines. */
			internal int nondiscarded_lines;
			/**
			 * Array, indexed by real file line number,
			 * indicating which lines changed.
			 * True means a difference exists.
			 */
			internal bool[] changed_flag;
			/*
			 * DiffEngine copy
			 */
			private DiffEngine parentClass;

			/// <summary>
			/// The two extra flags give a false slot before the first line and after the last, and
			/// every flag is addressed as 1 plus its line number. Reallocating also clears flags
			/// left from an earlier comparison.
			/// </summary>
			private void clear()
			{
				/* 
				 * Allocate a flag for each line of each file,
				 * saying whether that line is discarded. 
				 */
				changed_flag=new bool[buffered_lines+2];
			}
			/**
			 * Discard lines that have no matches in another file.
			 */
			internal void discard_confusing_lines(file_data f)
			{
				clear();
				byte [] discarded = discardable(f.equivCount());
				/* 
				 * Don't really discard the provisional lines except when
				 * they occur in a run of discardables, with nonprovisionals
				 * at the beginning and end.
				 */
				filterDiscards(discarded);
				/* 
				 * Actually discard the lines. 
				 */
				discard(discarded);
			}

			private byte[] discardable(int[] counts)
			{
				int end = buffered_lines;
				byte[] discards = new byte[end];

				int[] equivs = this.equivs;
				// many is the match count above which a line becomes provisional. Example: 1000
				// lines gives tem 15, one doubling and many 10; 5000 lines gives tem 78, three
				// doublings and many 40.
				int many = 5;
				int tem = end / 64;
	
				/* 
				 * Multiply MANY by approximate square root of number of lines. 
				 * That is the threshold for provisionally discarding lines. 
				 */
				while ((tem = tem >> 2) > 0)
					many *= 2;

				for (int i = 0; i < end; i++)
				{
					if (equivs[i] != 0)
					{
						/* 
						 * counts[] is an count of  other lines in the file that 
						 * hash as equivalent to this line.
						 */
						int nmatch = counts[equivs[i]];
						if (nmatch == 0)
							/* 
							 * Line does not match any line in other file. 
							 */
							discards[i] = 1;
						else if (nmatch > many)
							/* 
							 * Line matches some other lines, but too many.
							 */
							discards[i] = 2;
					}
				}
				return discards;
			}
			/// <summary>
			/// Works run by run over stretches of nonzero codes, leaving i on the run's last line
			/// so the for loop resumes after it. Only provisional codes are ever cleared here;
			/// definite discards always survive.
			/// </summary>
			private void filterDiscards(byte[] discards)
			{
				int end = buffered_lines;
				for (int i = 0; i < end; i++)
				{
					/* Cancel provisional discards not in middle of run of discards.   */
					if (discards[i] == 2)
					{
						// Each run is skipped as a whole once processed, so a provisional reached
						// here is at the front of a run. Leading provisionals are therefore
						// cancelled one by one, and every run processed below starts with a
						// definite discard.
						discards[i] = 0;
					}
					else if (discards[i] != 0)
					{
						int j, length;
						int provisional = 0;

						/* Find end of this run of discardable lines
						   and count how many are provisionally discardable. */
						for (j = i; j < end; j++)
						{
							if (discards[j] == 0)
								break;
							if (discards[j] == 2)
								provisional++;
						}

						/* Cancel provisional discards at end, and shrink the run. */
						while (j > i && discards[j-1] == 2)
						{
							discards[--j] = 0;
							provisional--;
						}

						// Example: a run of 8 with 3 provisionals gives 12, which is more than 8,
						// so all three are cancelled. With 2 provisionals, 8 is not more than 8,
						// and they go through the finer checks below.
						length = j-i;

						/*
						 * If 1/4 of the lines in the run are provisional,
						 * cancel discarding of all provisional lines in the run.
						 */
						if (provisional*4 > length)
						{
							while (j > i)
							{
								if (discards[--j] == 2)
									discards[j] = 0;
							}
						}
						else
						{
							int consec;
							int minimum = 1;
							int tem = length / 4;

							/*
							 * MINIMUM is approximate square root of LENGTH/4.
							 * A subrun of two or more provisionals can stand
							 * when LENGTH is at least 16.
							 * A subrun of 4 or more can stand when LENGTH >= 64.
							 */
							while ((tem = tem >> 2) > 0)
								minimum *= 2;
							// Example: length 20 gives tem 5 and one doubling to 2, then 3, so
							// subruns of three or more provisionals are cancelled and pairs stay.
							minimum++;

							/* Cancel any subrun of MINIMUM or more provisionals within the larger run. */
							for (j = 0, consec = 0; j < length; j++)
							{
								// When consec reaches minimum, j backs up to rescan the subrun.
								// consec then exceeds minimum on each of its lines, which clears
								// them, and clearing goes on until a non-provisional line resets
								// consec.
								if (discards[i+j] != 2)
									consec = 0;
								else if (minimum == ++consec)
									/* Back up to start of subrun, to cancel it all. */
									j -= consec;
								else if (minimum < consec)
									discards[i+j] = 0;
							}

							/*
							 * Scan from beginning of run until we find 3 or more
							 * nonprovisionals in a row or until the first nonprovisional
							 * at least 8 lines in. Until that point, cancel any provisionals.
							 */
							for (j = 0, consec = 0; j < length; j++)
							{
								if (j >= 8 && discards[i+j] == 1) 
									break;

								if (discards[i+j] == 2)
								{
									consec = 0;
									discards[i+j] = 0;
								}
								else if (discards[i+j] == 0)
									consec = 0;
								else
									consec++;
								if (consec == 3) 
									break;
							}

							/* I advances to the last line of the run. */
							i += length-1;

							/* Same thing, from end. */
							for (j = 0, consec = 0; j < length; j++)
							{
								// Mirror of the head scan, stepping backwards from the run's last
								// line.
								if (j >= 8 && discards[i-j] == 1) 
									break;

								if (discards[i-j] == 2)
								{
									consec = 0;
									discards[i-j] = 0;
								}
								else if (discards[i-j] == 0)
									consec = 0;
								else
									consec++;
								if (consec == 3) 
									break;
							}
						}
					}
				}
			}

			private void discard(byte[] discards)
			{
				int end = buffered_lines;
				int j = 0;
				for (int i = 0; i < end; i++)
				{
					if (discards[i] == 0)
					{
						undiscarded[j]=equivs[i];
						realindexes[j++] = i;
					}
					else
						changed_flag[1+i] = true;
				}
				nondiscarded_lines = j;
			}		
			
			/// <summary>
			/// The Hashtable is shared by both files, so equal elements in either array get the
			/// same code, starting from the engine's equiv_max. Example: first array x, y and
			/// second array y, z give codes 1, 2 and 2, 3. A null element makes the Hashtable throw
			/// ArgumentNullException.
			/// </summary>
			internal file_data(object[] data,System.Collections.Hashtable h,DiffEngine parentClass)
			{
				buffered_lines=data.Length;
				this.parentClass=parentClass;
				equivs=new int[buffered_lines];
				// Sized for the case where nothing is discarded; only the first nondiscarded_lines
				// entries are meaningful after discard runs.
				undiscarded = new int[buffered_lines];
				realindexes = new int[buffered_lines];
				for(int k=0;k<data.Length;k++)
				{
					if(!h.ContainsKey(data[k]))
						h.Add(data[k],equivs[k]=parentClass.equiv_max++);
					else
						equivs[k]=(int)h[data[k]];
				}
			}

			/*
			 * Slide each run of changes forward while the first changed line
			 * equals the following unchanged one, so that runs can join.
			 */
			internal void shift_boundaries(file_data f)
			{	
				// i walks this file and j walks the other. Each unchanged line here is paired with
				// the next unchanged line there, and changed lines in the other file are skipped
				// and recorded in other_preceding.
				bool[] changed=changed_flag;
				bool[] other_changed=f.changed_flag;
				int i = 0;
				int j = 0;
				int len = buffered_lines;
				int preceding = -1;
				int other_preceding = -1;

				while (true)
				{
					/* Scan forwards to find beginning of another run of changes.
					   Also keep track of the corresponding point in the other file. */
					while (i < len && !changed[1+i])
					{
						// j++ inside the condition moves j past the tested line, so the loop ends
						// with j one past the line paired with line i.
						while (other_changed[1+j++]) /* Non-corresponding lines in the other file will count as the
			 preceding batch of changes. */
							other_preceding = j;
						i++;
					}

					if (i == len)
						break;

					int start = i;
					int other_start = j;
					int end;

					while (true)
					{
						/* Find the end of this run of changes.  */
						while (i < len && changed[1+i])
							i++;
						end = i;

						/* 
						 * Move the changed region forward, so long as the first changed 
						 * line matches the following unchanged one.
						 */
						if (end == len || equivs[start] != equivs[end] || other_changed[1+j]
							|| (preceding >= 0 && start == preceding)
							|| (other_preceding >= 0 && other_start == other_preceding))
							break;
						changed[1+end] = true;
						changed[1+start++] = false;
						i++;
						j++;
					}
					preceding = i;
					other_preceding = j;
				}
			}
		}//file_data

		#endregion

		#region Construct and Destruct area
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="objbef">Before list of object</param>
		/// <param name="objaft">After list of object</param>
		public DiffEngine(object[] objbef,object[] objaft)
		{
			// The capacity covers the case where every element is distinct. File 0 is coded first,
			// so its elements take the lower codes.
			System.Collections.Hashtable h=
				new System.Collections.Hashtable(objbef.Length+objaft.Length);
			filevec[0]=new file_data(objbef,h,this);
			filevec[1]=new file_data(objaft,h,this);
		}
		#endregion

		#region Private algorithm

		/*
		 * Find the midpoint of the shortest edit script for a 
		 * given subsequence.
		 *
		 * A forward and a backward search are run in turns
		 * until they meet on a diagonal.
		 *
		 * Return value: the diagonal of the meeting point.
		 * The number of edits for this subsequence is stored in "cost".
		 */
		private int diag(int xoff,int xlim,int yoff,int ylim)
		{
			int fd=fdiagoff;
			int bd=bdiagoff;
			int[] fdiag=this.fdiag;
			int[] bdiag=this.bdiag;
			int[] xv=xvec;
			int[] yv=yvec;
			// Example: xoff 0, xlim 4, yoff 0, ylim 3 gives valid diagonals -3 to 4, forward start
			// diagonal 0 and backward start diagonal 1. Their difference is odd, so the forward
			// pass checks for overlap and a meeting returns cost 2c minus 1; with an even
			// difference the backward pass checks and cost is 2c.
			int dmin = xoff - ylim;int dmax = xlim - yoff;	/* Limits of the valid diagonals. */
			int fmid = xoff - yoff;						/* Midpoint of previous diagonal in the forward search. */
			int bmid = xlim - ylim; 					/* Midpoint of previous diagonal in the backwards search. */
			int fmin = fmid, fmax = fmid;				/* Limits of the diagonals that must be searched. */
			int bmin = bmid, bmax = bmid;
			bool odd = ((fmid - bmid) & 1) != 0;		/* If 1, the eventual meeting
														   point is definitive: it is known to be part of a shortest edit script. */

			/* 
			 * Start both searches on their middle diagonals.
			 */
			fdiag[fd + fmid] = xoff;
			bdiag[bd + bmid] = xlim;

			for (int c = 1; ; ++c)
			{
				bool big_snake = false;

				// Widens the forward range by one diagonal on each side while it stays valid,
				// writing -1 just outside so the choice below never takes an unvisited neighbour.
				// At a limit the range shrinks by one instead, keeping d in steps of two.
				if (fmin > dmin)
					fdiag[fd+--fmin - 1] = -1;
				else
					++fmin;
				if (fmax < dmax)
					fdiag[fd+ ++fmax + 1] = -1;
				else
					--fmax;

				for (int d = fmax; d >= fmin; d -= 2)
				{
					int x, y, tlo = fdiag[fd + d - 1], thi = fdiag[fd + d + 1];

					// Takes the further of a step right from diagonal d minus 1 (x plus one) or a
					// step down from d plus 1 (same x), then follows equal codes along the
					// diagonal.
					if (tlo >= thi)
						x = tlo + 1;
					else
						x = thi;
					int oldx = x;
		
					y = x - d;
					while (x < xlim && y < ylim && xv[x] == yv[y])
					{
						++x;
						++y;
					}
					if (x - oldx > 20)
						big_snake = true;
					fdiag[fd + d] = x;
					// Meets when the forward x on this diagonal has reached or passed the backward
					// x; that diagonal is returned.
					if (odd && bmin <= d && d <= bmax && bdiag[bd + d] <= fdiag[fd + d])
					{
						cost = 2 * c - 1;
						return d;
					}
				}

				// Backward mirror of the widening above; int.MaxValue marks unvisited neighbours
				// so the smaller-x choice ignores them.
				if (bmin > dmin)
					bdiag[bd+--bmin - 1] = int.MaxValue;
				else
					++bmin;
				if (bmax < dmax)
					bdiag[bd+ ++bmax + 1] = int.MaxValue;
				else
					--bmax;

				for (int d = bmax; d >= bmin; d -= 2)
				{
					int x, y, tlo = bdiag[bd + d - 1], thi = bdiag[bd + d + 1];

					// Takes the smaller x: from d minus 1 a step up keeps x, and from d plus 1 a
					// step left takes one off it.
					if (tlo < thi)
						x = tlo;
					else
						x = thi - 1;
					int oldx = x;
					y = x - d;
					while (x > xoff && y > yoff && xv[x - 1] == yv[y - 1])
					{
						--x;
						--y;
					}
					if (oldx - x > 20)
						big_snake = true;
					bdiag[bd + d] = x;
					if (!odd && fmin <= d && d <= fmax && bdiag[bd + d] <= fdiag[fd + d])
					{
						cost = 2 * c;
						return d;
					}
				}
			}//End for
		}		
		
		/*
		 * Compare in detail contiguous subsequences of the two files
		 * which are known, as a whole, to match each other.
		 *
		 * The subsequence of file 0 is [XOFF, XLIM) and likewise for file 1.
		 *
		 * Note that XLIM, YLIM are exclusive bounds.
		 * All line numbers are origin-0 and discarded lines are not counted.
		 */
		private void compareseq(int xoff, int xlim, int yoff, int ylim)
		{
			// Slide down the bottom initial diagonal. 
			while(xoff < xlim && yoff < ylim && xvec[xoff] == yvec[yoff]) 
			{
				// Matching leading and trailing elements are removed first, so the search only
				// sees sections that start and end with a difference.
				++xoff; ++yoff;
			}

			// Slide up the top initial diagonal.
			while(xlim > xoff && ylim > yoff && xvec[xlim - 1] == yvec[ylim - 1]) {
				--xlim; --ylim;
			}

			// Handle simple cases.
			if(xoff == xlim) {
				// With one side empty, every remaining line of the other side is changed.
				// realindexes maps the compact position back to the real line, and 1 is added for
				// the leading false slot.
				while (yoff < ylim)
					filevec[1].changed_flag[1+filevec[1].realindexes[yoff++]] = true;
				return;
			}
			else if(yoff == ylim) {
				while (xoff < xlim)
					filevec[0].changed_flag[1+filevec[0].realindexes[xoff++]] = true;
				return;
			}
			// Find a point of correspondence in the middle of the files.
			int d = diag (xoff, xlim, yoff, ylim);

			// cost is an instance field that later diag calls in the recursion overwrite, so it is
			// copied right after this call.
			int c = cost;
			/* 
			 * Use that correspondence to divide this problem into two subproblems,
			 * one for earlier in the files, and one for later in the files.
			 * Then recursively compare the pairs of subproblems. 
			 */
			int b = bdiag[bdiagoff + d];
			
			// b is the x of the meeting point from the backward search and b minus d is its y. The
			// two recursive calls split the section at that point.
			if (c == 1)
			{
				/*
				 * This should be impossible, because it implies that
				 * one of the two subsequences is empty,
				 * and that case was handled above without calling `diag'.
				 */
				throw new ArgumentException("Empty subsequence");
			}
			else
			{
				/* Recurse with halves of the sequences.   */
				compareseq(xoff, b, yoff, b-d);
				compareseq(b, xlim, b-d, ylim);
			}
		}
		
		/*
		 * Discard lines from one file that have no matches in the other file.
		 *
		 * A line which is discarded will not be considered by the actual
		 * comparison algorithm; it will be as if that line were not in the file.
		 * The file's nondiscarded_lines and realindexes fields give the relationship
		 * between positions in the altered file and positions in the original file.
		 */
		private void discard_confusing_lines()
		{
			// Set up table of which lines are going to be discarded.
			filevec[0].discard_confusing_lines(filevec[1]);
			// File 0 is filtered first, then file 1; each call reads counts taken from the other
			// file.
			filevec[1].discard_confusing_lines(filevec[0]);

		}
		/*
		 * Adjust inserts/deletes of blank lines to join changes
		 * as much as possible.
		 */
		private void shift_boundaries()
		{
			if (inhibit)
			{
				return;
			}
			/*
			 * We have 2 files to shift boundaries for.
			 */
			filevec[0].shift_boundaries(filevec[1]);
			// File 1 is shifted after file 0 and reads file 0's flags as already shifted.
			filevec[1].shift_boundaries(filevec[0]);

		}
		#endregion Private algorithm

		/*
		 * Compare file 0 and file 1 using forward script
		 * Return a DiffEngine.Change defining script line to code
		 */
		public DiffEngine.Change Compare()
		{
			// Forward order, earliest change first, which is the order Diff.Differences hands to
			// print_script.
			return Compare(false);
		}

		/**
		 * Compare file 0 and file 1 and returns a DiffEngine.Change defining
		 * the matching between two files.
		 * @param reverse if true return the change in backwards order (last line first)
		 * otherwise, if false, return the change in forwards order (first line first)
		 */
		public DiffEngine.Change Compare(bool reverse)
		{
			return Compare(reverse?reverseScript:forwardScript);
		}

		private DiffEngine.Change Compare(ScriptBuilder bld)
		{
			// The order matters. Discarding fills the compact vectors that compareseq reads,
			// compareseq must finish setting flags before boundaries shift, and only then are the
			// flags turned into records.
			discard_confusing_lines();
			/*
			 * Set up vectors recording equivalence classes of each line (ignoring discards).
			 * Each file uses its own vector.
			 */
			xvec=filevec[0].undiscarded;
			yvec=filevec[1].undiscarded;

			// One slot per diagonal plus a marker slot on each side. Example: 4 and 3 undiscarded
			// lines give 10 slots and offset 4, so diagonals -3 to 4 sit at indices 1 to 8, and 0
			// and 9 hold the -1 and int.MaxValue markers.
			int diags=filevec[0].nondiscarded_lines+filevec[1].nondiscarded_lines+3;
			fdiag=new int[diags];
			fdiagoff= filevec[1].nondiscarded_lines+1;
			bdiag=new int[diags];
			bdiagoff=filevec[1].nondiscarded_lines+1;
			compareseq (0, filevec[0].nondiscarded_lines, 0, filevec[1].nondiscarded_lines);
			// Released once the search ends; the next Compare call allocates them again.
			fdiag=null;
			bdiag=null;
			/*
			 * Modify the results slightly to make them prettier in cases where that can validly be done.
			 */
			shift_boundaries();
			/* Get the results of comparison in the form of a chain
			   of `struct change's -- an edit script.  */
			return bld.build_script(filevec[0].changed_flag,filevec[0].buffered_lines,filevec[1].changed_flag,filevec[1].buffered_lines);
		}


		internal interface ScriptBuilder
		{
 
			/// <summary>
			/// Builders receive the real line counts, not the compact ones, because changed_flag is
			/// indexed by real line plus 1.
			/// </summary>
			Change build_script(bool[] changed0,int len0,bool[] changed1,int len1);

		}//ScriptBuilder interface
	}//DiffEngine  
}
