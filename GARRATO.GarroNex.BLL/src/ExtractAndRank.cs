using System;
using System.Globalization;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Ranks a record's text against the search terms and takes an extract of the text
	/// around the first term found, for the search result list
	/// </summary>
	public class ExtractAndRank
	{
		private const int ExtractLength = 200;
		private string mExtract = "";
		private float mRanking;

		/// <summary>
		/// Part of the text around the first term found
		/// </summary>
		public string Extract { get { return mExtract; } }

		/// <summary>
		/// How well the text matches: each term found counts once, and each
		/// further occurrence of it adds a little; 0 when no term is found
		/// </summary>
		public float Ranking { get { return mRanking; } }

		public void Process(string Text, string[] SearchTerms)
		{
			mExtract = "";
			mRanking = 0;
			if (string.IsNullOrEmpty(Text) || SearchTerms == null)
				return;
			CompareInfo ci = CultureInfo.InvariantCulture.CompareInfo;
			int first = -1;
			foreach (string raw in SearchTerms)
			{
				if (raw == null) continue;
				string term = raw.Replace("*", "").Replace("%", "").Trim();
				if (term.Length == 0) continue;
				int count = 0;
				int at = ci.IndexOf(Text, term, CompareOptions.IgnoreCase);
				if (at >= 0 && (first < 0 || at < first))
					first = at;
				while (at >= 0)
				{
					count++;
					at = ci.IndexOf(Text, term, at + term.Length, CompareOptions.IgnoreCase);
				}
				if (count > 0)
					mRanking += 1f + (count - 1) * 0.1f;
			}
			if (first < 0)
				return;
			int start = Math.Max(0, first - ExtractLength / 4);
			int length = Math.Min(ExtractLength, Text.Length - start);
			mExtract = (start > 0 ? "..." : "") + Text.Substring(start, length).Trim() + (start + length < Text.Length ? "..." : "");
		}
	}
}
