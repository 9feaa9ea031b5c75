using BELREVEX.Sanktionslisten.Core.Config.Inquiry;
using BELREVEX.Sanktionslisten.Core.Main.Engine;
using BELREVEX.Sanktionslisten.Core.Main.Engine.Methods.SWG.Utilities;
using SimMetrics.Net.Metric;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry
{
    /// <summary>
    /// The name-matching engine: prepares names once (CreateComparableString) and scores a search
    /// name against a listed name from 0 to 100 (CalculateMatch). Declared here rather than in
    /// Main.Engine, where its name would clash with System.StringComparer.
    /// </summary>
    internal class StringComparer
    {
        private readonly InquiryConfig _config;
        private readonly char[] _separators;
        private readonly Dictionary<string, string> _synonyms = new Dictionary<string, string>();
        private readonly HashSet<string> _commonWords;
        private readonly SmithWatermanGotoh _metric = new SmithWatermanGotoh(new SubCostRange5ToMinus3());
        // The factor of a perfect word; raised word scores are taken relative to it, so a perfect
        // word counts 1 and weaker words fall behind it by their factors.
        private readonly double _perfectWordFactor;

        public StringComparer(InquiryConfig config)
        {
            _config = config;
            _separators = config.SeparatorChars.Concat(new[] { ' ' }).ToArray();
            // A word standing in several groups takes the ReplaceWord of the first.
            foreach (var item in config.SynonymWords.Items)
                foreach (var word in item.Words)
                    if (!_synonyms.ContainsKey(word))
                        _synonyms.Add(word, item.ReplaceWord);
            _commonWords = new HashSet<string>(config.CommonWords.Words.Select(w => w.ToLower().Trim()));
            _perfectWordFactor = RaiseFactor(1d);
        }

        /// <summary>
        /// Lower case, substring replacements, split into words, synonyms replaced by their group's
        /// ReplaceWord, each word weighted by its length and, if common, by CommonWordValueFactor.
        /// </summary>
        public ComparableString CreateComparableString(string value)
        {
            var text = (value ?? string.Empty).ToLower();
            foreach (var r in _config.SubStringReplacements.Replacements.Where(r => !string.IsNullOrEmpty(r.Find)))
                text = text.Replace(r.Find.ToLower(), (r.ReplaceWith ?? string.Empty).ToLower());

            var words = new List<ComparableWord>();
            foreach (var word in text.Split(_separators, StringSplitOptions.RemoveEmptyEntries))
            {
                var compared = _synonyms.TryGetValue(word, out var replaceWord) ? replaceWord : word;
                var weight = LengthFactor(compared.Length);
                if (_commonWords.Contains(word) || _commonWords.Contains(compared))
                    weight *= (double)_config.CommonWordValueFactor;
                words.Add(new ComparableWord(compared, weight));
            }
            return new ComparableString(words);
        }

        /// <summary>
        /// The mean of two directions: the search words matched to the best candidate words, and
        /// the candidate words to the best search words. When the first alone stays below threshold,
        /// the second can no longer lift the mean to the required percentage, and it is skipped.
        /// </summary>
        public int CalculateMatch(ComparableString search, ComparableString candidate, decimal threshold)
        {
            var forward = Score(search, candidate);
            if (forward < (double)threshold)
                return ToPercent(forward / 2);
            return ToPercent((forward + Score(candidate, search)) / 2);
        }

        private static int ToPercent(double score)
        {
            return (int)Math.Round(Math.Max(0d, Math.Min(1d, score)) * 100);
        }

        /// <summary>
        /// Weighted mean over the words of 'from' of each word's best score among the words of 'to'.
        /// </summary>
        private double Score(ComparableString from, ComparableString to)
        {
            if (from.TotalWeight <= 0)
                return 0;
            double sum = 0;
            foreach (var word in from.Words.Where(w => w.Weight > 0))
                sum += word.Weight * to.Words.Select(o => WordScore(word.Text, o.Text)).DefaultIfEmpty(0).Max();
            return sum / from.TotalWeight;
        }

        /// <summary>
        /// Smith-Waterman-Gotoh similarity of two words, raised by the first WordScoreSettings entry
        /// whose bound it reaches; 0 for words whose lengths differ by more than
        /// MaxWordLengthDistanceFactor of the longer one.
        /// </summary>
        private double WordScore(string a, string b)
        {
            if (Math.Abs(a.Length - b.Length) > (double)_config.MaxWordLengthDistanceFactor * Math.Max(a.Length, b.Length))
                return 0;
            var similarity = a == b ? 1d : _metric.GetSimilarity(a, b);
            return similarity * RaiseFactor(similarity) / _perfectWordFactor;
        }

        private double RaiseFactor(double similarity)
        {
            var setting = _config.WordScoreSettings.Items.FirstOrDefault(s => similarity >= (double)s.LwbWordScore);
            return setting == null ? 1d : (double)setting.ValueFactor;
        }

        /// <summary>
        /// The factor of the longest WordLengthSettings entry not longer than the word; 1 if none.
        /// </summary>
        private double LengthFactor(int length)
        {
            var setting = _config.WordLengthSettings.Items.Where(s => s.WordLength <= length).OrderBy(s => s.WordLength).LastOrDefault();
            return setting == null ? 1d : (double)setting.ValueFactor;
        }
    }
}
