using System;
using System.Collections;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml.XPath;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Provides a set of generic utility methods.  
	/// </summary>
	public class Utilities
	{

		/// <summary>
		/// This is a recursive method to pefrom a classical mergsort routine on the ArrayList .
		/// The ArrayList passed as argument is sorted in place.
		/// </summary>
		/// <param name="arrayList">ArrayList to sort</param>
		/// <param name="comparer">IComparer object type used to compare obejct</param>
		public static void SortMerge(ArrayList arrayList, IComparer comparer)
		{
			if(arrayList == null)
			{
				throw new ArgumentNullException("arrayList");  // nothing to sort
			}
			if(comparer == null)
			{
				throw new ArgumentNullException("comparer");   // need comparer object
			}
            
			object[] srcArray = arrayList.ToArray(); // start the sort
			SortMerge(srcArray, null, comparer);
			arrayList.Clear();
			arrayList.AddRange(srcArray);
		}
        
		/// <summary>
		/// This is a recursive method to pefrom a classical mergsort routine on the object array. 
		/// The given object array is sorted in place.
		/// </summary>
		/// <param name="arr">ArrayList to sort</param>
		/// <param name="comparer">IComparer object type used to compare obejct</param>
		public static void SortMerge(object[] arr, IComparer comparer)
		{
			SortMerge(arr, null, comparer);
		}

		/// <summary>
		/// This is a recursive method to pefrom a classical mergsort routine on the object array. 
		/// A temporary array may be passed to avoid allocation and GC during repeated sorts.
		/// The given object array is sorted in place.
		/// </summary>
		/// <param name="arr">Array to sort</param>
		/// <param name="tmpArr">a temporary array used during the sort</param>
		/// <param name="comparer">IComparer object type used to compare obejct</param>
		public static void SortMerge(object[] arr, object[] tmpArr, IComparer comparer)
		{
			SortMerge(arr, tmpArr, comparer, 0, arr.Length - 1);
		}

		/// <summary>
		/// This is a recursive method to pefrom a classical mergsort routine on the object array. 
		/// A temporary array may be passed to avoid allocation and GC during repeated sorts.
		/// The given object array is sorted in place.
		/// </summary>
		/// <param name="arr">Array to sort</param>
		/// <param name="tmpArr">a temporary array used during the sort</param>
		/// <param name="comparer">IComparer object type used to compare obejct</param>
		/// <param name="si">starting index of the sort</param>
		/// <param name="ei">ending index of the sort</param>
		public static void SortMerge(object[] arr, object[] tmpArr, IComparer comparer, int si, int ei)
		{
			if(arr == null)
			{
				throw new ArgumentNullException("arr");
			}
			if(comparer == null)
			{
				throw new ArgumentNullException("comparer");
			}

			if(tmpArr == null)
			{
				tmpArr = (object[])arr.Clone();
			}
			else
			{
				Array.Copy(arr, tmpArr, arr.Length);
			}

			SortMergeHelper(arr, tmpArr, comparer, si, ei);
		}


		private static void SortMergeHelper(object[] arr, object[] tmpArr, IComparer comparer, int si, int ei)
		{
			int i, i1, i2, j, mid;
			object srcElmt1 = null, srcElmt2 = null;
        
			// for smaller ranges, do an insert sort
			if(ei - si < 6)
			{
				// insert sort
				for(i=si+1; i<=ei; i++)
				{
					srcElmt1 = arr[i];
					for(j=i; j>si; j--)
					{
						srcElmt2 = arr[j-1];
						if(comparer.Compare(srcElmt1, srcElmt2) >= 0)
							break;
						else
							arr[j] = srcElmt2;
					}
					if(i != j)
						arr[j] = srcElmt1;
				}
				return;
			}

			mid = (si + ei) / 2;
            
			// sort the two halves
			SortMergeHelper(tmpArr, arr, comparer, si, mid);
			SortMergeHelper(tmpArr, arr, comparer, mid+1, ei);
        
			i1 = si;
			i2 = mid+1;

			// merge the two sorted halves into the target  array..
			for(i=si; i<=ei; i++) 
			{
				if(i1 <= mid)
					srcElmt1 = tmpArr[i1];
				if(i2 <= ei)
					srcElmt2 = tmpArr[i2];

				if(i2 > ei || (i1 <= mid && comparer.Compare(srcElmt1, srcElmt2) <= 0))
				{
					arr[i] = srcElmt1;
					i1++;
				}
				else
				{
					arr[i] = srcElmt2;
					i2++;
				}
			}
		}


	}
}
