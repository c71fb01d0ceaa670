namespace IXVEVO.DeviceAutomation
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text.RegularExpressions;

    /// <summary>
    ///     Provides string comparing and searching operations.
    /// </summary>
    public static class StringMatcher
    {
        /// <summary>
        ///     Determines whether the specified string matches the given input.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="input">The input to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="ignoreCase">if set to <c>true</c> then ignore case while matching; otherwise matching is case-sensitive.</param>
        /// <returns>
        ///     <c>true</c> if the specified value matches the given input; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsMatch(string value, string input, StringMatch match, bool ignoreCase)
        {
            var isMatch = IsMatch(value, input, match, GetStringComparison(ignoreCase));
            return isMatch;
        }

        /// <summary>
        ///     Determines whether the specified string matches the given input.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="input">The input to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="comparison">One of the enumeration values that specifies the rules for the comparison.</param>
        /// <returns>
        ///     <c>true</c> if the specified value matches the given input; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsMatch(string value, string input, StringMatch match, StringComparison comparison)
        {
            bool isMatch;

            // If either side is null, the result is true only when both are null, whatever the
            // match type.
            if (input == null || value == null)
            {
                isMatch = input == value;
            }
            else
            {
                switch (match)
                {
                    case StringMatch.Exact:
                        isMatch = input.Equals(value, comparison);
                        break;

                    case StringMatch.Contains:
                        // IndexOf is used because string.Contains has no StringComparison overload
                        // on .NET Framework.
                        isMatch = input.IndexOf(value, comparison) >= 0;
                        break;

                    case StringMatch.StartsWith:
                        isMatch = input.StartsWith(value, comparison);
                        break;

                    case StringMatch.EndsWith:
                        isMatch = input.EndsWith(value, comparison);
                        break;

                    case StringMatch.Regex:
                        // Here value is the pattern and input is the text searched. An invalid
                        // pattern makes Regex throw ArgumentException.
                        isMatch = Regex.IsMatch(input, value, GetRegexOptions(comparison));
                        break;

                    default:
                        // An undefined StringMatch value never matches and does not throw.
                        isMatch = false;
                        break;
                }
            }

            return isMatch;
        }

        /// <summary>
        ///     Determines whether the specified value matches the given input.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="input">The input to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="ignoreCase">if set to <c>true</c> then ignore case while matching; otherwise matching is case-sensitive.</param>
        /// <param name="ignoreWhiteSpace">if set to <c>true</c> then white space is ignored.</param>
        /// <returns>
        ///     <c>true</c> if the specified value matches the given input; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsMatch(string value, string input, StringMatch match, bool ignoreCase, bool ignoreWhiteSpace)
        {
            var isMatch = IsMatch(value, input, match, GetStringComparison(ignoreCase), ignoreWhiteSpace);
            return isMatch;
        }

        /// <summary>
        ///     Determines whether the specified value matches the given input.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="input">The input to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="comparison">One of the enumeration values that specifies the rules for the comparison.</param>
        /// <param name="ignoreWhiteSpace">if set to <c>true</c> then white space is ignored.</param>
        /// <returns>
        ///     <c>true</c> if the specified value matches the given input; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsMatch(string value,
                                   string input,
                                   StringMatch match,
                                   StringComparison comparison,
                                   bool ignoreWhiteSpace)
        {
            bool isMatch;

            if (ignoreWhiteSpace)
            {
                // For Regex, white space is removed only from the input. The pattern is left as
                // written, and IgnorePatternWhitespace makes the regex engine skip white space
                // inside it. This also turns on '#' comments, so a literal '#' must be escaped.
                if (match == StringMatch.Regex)
                {
                    isMatch = Regex.IsMatch(RemoveWhiteSpace(input),
                                            value,
                                            GetRegexOptions(comparison) | RegexOptions.IgnorePatternWhitespace);
                }
                else
                {
                    // White space is stripped from both sides before matching. For example, "Tray
                    // 1" with StartsWith matches the input "Tray1 Letter".
                    isMatch = IsMatch(RemoveWhiteSpace(value),
                                      RemoveWhiteSpace(input),
                                      match,
                                      comparison);
                }
            }
            else
            {
                isMatch = IsMatch(value, input, match, comparison);
            }

            return isMatch;
        }

        /// <summary>
        ///     Determines whether any of the given inputs has a match to the specified value.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="ignoreCase">if set to <c>true</c> then ignore case while matching; otherwise matching is case-sensitive.</param>
        /// <returns>
        ///     <c>true</c> if any of the inputs has a match to the specified value; otherwise, <c>false</c>.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static bool HasMatch(string value, IEnumerable<string> inputs, StringMatch match, bool ignoreCase)
        {
            var hasMatch = HasMatch(value, inputs, match, GetStringComparison(ignoreCase));
            return hasMatch;
        }

        /// <summary>
        ///     Determines whether any of the given inputs has a match to the specified value.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="comparison">One of the enumeration values that specifies the rules for the comparison.</param>
        /// <returns>
        ///     <c>true</c> if any of the inputs has a match to the specified value; otherwise, <c>false</c>.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static bool HasMatch(string value,
                                    IEnumerable<string> inputs,
                                    StringMatch match,
                                    StringComparison comparison)
        {
            if (inputs == null)
            {
                throw new ArgumentNullException(nameof(inputs));
            }

            // Any stops at the first match. An empty sequence returns false.
            var hasMatch = inputs.Any(n => IsMatch(value, n, match, comparison));
            return hasMatch;
        }

        /// <summary>
        ///     Finds the best match for the specified value from a given list of inputs.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The list of inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="ignoreCase">if set to <c>true</c> then ignore case while matching; otherwise matching is case-sensitive.</param>
        /// <returns>
        ///     The first best matching input from the given list of inputs; otherwise,
        ///     <c>null</c> if no match is found.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static string FindBestMatch(string value, IEnumerable<string> inputs, StringMatch match, bool ignoreCase)
        {
            var result = FindBestMatch(value, inputs, match, GetStringComparison(ignoreCase));
            return result;
        }

        /// <summary>
        ///     Finds the best match for the specified value from a given list of inputs.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The list of inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="comparison">One of the enumeration values that specifies the rules for the comparison.</param>
        /// <returns>
        ///     The first best matching input from the given list of inputs; otherwise,
        ///     <c>null</c> if no match is found.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static string FindBestMatch(string value,
                                           IEnumerable<string> inputs,
                                           StringMatch match,
                                           StringComparison comparison)
        {
            if (inputs == null)
            {
                throw new ArgumentNullException(nameof(inputs));
            }

            // When several inputs match, the shortest wins. OrderBy is stable, so among inputs of
            // equal length the earliest one wins. With Contains and the value "A4", the inputs "A4
            // Long" and "A4" give "A4".
            var bestMatch = inputs.Where(input => IsMatch(value, input, match, comparison))
                                  .OrderBy(n => n.Length)
                                  .FirstOrDefault();
            return bestMatch;
        }

        /// <summary>
        ///     Finds the best match for the specified value from a given list of inputs.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The list of inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="ignoreCase">if set to <c>true</c> then ignore case while matching; otherwise matching is case-sensitive.</param>
        /// <param name="ignoreWhiteSpace">if set to <c>true</c> then white space is ignored.</param>
        /// <returns>
        ///     The first best matching input from the given list of inputs; otherwise,
        ///     <c>null</c> if no match is found.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static string FindBestMatch(string value,
                                           IEnumerable<string> inputs,
                                           StringMatch match,
                                           bool ignoreCase,
                                           bool ignoreWhiteSpace)
        {
            var result = FindBestMatch(value, inputs, match, GetStringComparison(ignoreCase), ignoreWhiteSpace);
            return result;
        }

        /// <summary>
        ///     Finds the best match for the specified value from a given list of inputs.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The list of inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="comparison">One of the enumeration values that specifies the rules for the comparison.</param>
        /// <param name="ignoreWhiteSpace">if set to <c>true</c> then white space is ignored.</param>
        /// <returns>
        ///     The first best matching input from the given list of inputs; otherwise,
        ///     <c>null</c> if no match is found.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static string FindBestMatch(string value,
                                           IEnumerable<string> inputs,
                                           StringMatch match,
                                           StringComparison comparison,
                                           bool ignoreWhiteSpace)
        {
            if (inputs == null)
            {
                throw new ArgumentNullException(nameof(inputs));
            }

            var bestMatch = inputs.Where(input => IsMatch(value, input, match, comparison, ignoreWhiteSpace))
                                  .OrderBy(n => n.Length)
                                  .FirstOrDefault();
            return bestMatch;
        }

        /// <summary>
        ///     Finds the best match for the specified value from a given list of inputs.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The list of inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="ignoreCase">if set to <c>true</c> then ignore case while matching; otherwise matching is case-sensitive.</param>
        /// <param name="ignoreWhiteSpace">if set to <c>true</c> then white space is ignored.</param>
        /// <param name="allowPartialMatch">
        ///     if set to <c>true</c> then also allows partial matches from the specified value;
        ///     otherwise only allow full matches.
        /// </param>
        /// <returns>
        ///     The first best matching input from the given list of inputs; otherwise,
        ///     <c>null</c> if no match is found.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static string FindBestMatch(string value,
                                           IEnumerable<string> inputs,
                                           StringMatch match,
                                           bool ignoreCase,
                                           bool ignoreWhiteSpace,
                                           bool allowPartialMatch)
        {
            var result = FindBestMatch(value,
                                       inputs,
                                       match,
                                       GetStringComparison(ignoreCase),
                                       ignoreWhiteSpace,
                                       allowPartialMatch);
            return result;
        }

        /// <summary>
        ///     Finds the best match for the specified value from a given list of inputs.
        /// </summary>
        /// <param name="value">The value to test.</param>
        /// <param name="inputs">The list of inputs to search.</param>
        /// <param name="match">
        ///     The match type that indicates how the comparison should be performed.
        ///     Default value is <see cref="StringMatch.Exact" />.
        /// </param>
        /// <param name="comparison">One of the enumeration values that specifies the rules for the comparison.</param>
        /// <param name="ignoreWhiteSpace">if set to <c>true</c> then white space is ignored.</param>
        /// <param name="allowPartialMatch">
        ///     if set to <c>true</c> then also allows partial matches from the specified value;
        ///     otherwise only allow full matches.
        /// </param>
        /// <returns>
        ///     The first best matching input from the given list of inputs; otherwise,
        ///     <c>null</c> if no match is found.
        /// </returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="inputs" /> is <c>null</c>.</exception>
        public static string FindBestMatch(string value,
                                           IEnumerable<string> inputs,
                                           StringMatch match,
                                           StringComparison comparison,
                                           bool ignoreWhiteSpace,
                                           bool allowPartialMatch)
        {
            if (inputs == null)
            {
                throw new ArgumentNullException(nameof(inputs));
            }

            // The value is shortened one character at a time from the end until some input
            // matches. For example, "Letterx" tries "Letterx", then "Letter", and so on. The first
            // prefix length that matches decides the result.
            if (allowPartialMatch && value != null)
            {
                // The loop stops before length zero, so an empty value returns null, even though
                // an empty string would match any input under Contains.
                for (var i = value.Length; i > 0; i--)
                {
                    var bestMatch = FindBestMatch(value.Substring(0, i), inputs, match, comparison, ignoreWhiteSpace);
                    if (bestMatch != null)
                    {
                        return bestMatch;
                    }
                }

                // No prefix of the value matched any input.
                return null;
            }

            var bestMatchInput = FindBestMatch(value, inputs, match, comparison, ignoreWhiteSpace);

            return bestMatchInput;
        }

        private static StringComparison GetStringComparison(bool ignoreCase)
        {
            // Ordinal comparison keeps the bool overloads free of the current culture's rules.
            var value = ignoreCase ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal;
            return value;
        }

        private static RegexOptions GetRegexOptions(StringComparison comparison)
        {
            RegexOptions value;
            switch (comparison)
            {
                // Ordinal comparisons map to CultureInvariant, because Regex has no ordinal mode.
                // Case folding then follows invariant culture rules.
                case StringComparison.CurrentCulture:
                    value = RegexOptions.None;
                    break;

                case StringComparison.CurrentCultureIgnoreCase:
                    value = RegexOptions.IgnoreCase;
                    break;

                case StringComparison.InvariantCulture:
                case StringComparison.Ordinal:
                    value = RegexOptions.CultureInvariant;
                    break;

                case StringComparison.InvariantCultureIgnoreCase:
                case StringComparison.OrdinalIgnoreCase:
                    value = RegexOptions.IgnoreCase | RegexOptions.CultureInvariant;
                    break;

                // StringComparison values that are not listed fall back to a culture-sensitive,
                // case-sensitive regex.
                default:
                    value = RegexOptions.None;
                    break;
            }

            return value;
        }

        private static string RemoveWhiteSpace(string value)
        {
            // A null value stays null, so the null rule in IsMatch still applies after white space
            // is removed.
            return value != null
                ? Regex.Replace(value, @"\s+", string.Empty)
                : null;
        }
    }
}
