namespace IXVEVO.DeviceAutomation
{
    using System;
    using System.Threading;

    /// <summary>
    ///     Wait for something to happen up to a timeout period.
    /// </summary>
    public static class Wait
    {
        /// <summary>
        ///     Wait while the given action returns true, or the wait time expires, checking at one second intervals.
        /// </summary>
        /// <param name="action">An action that evaluates to true or false.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForTrue(Func<bool> action, TimeSpan waitTime)
        {
            // With no interval given, WaitForState polls once a second.
            var passed = WaitForBoolState(action, true, waitTime);
            return passed;
        }

        /// <summary>
        ///     Wait while the given action returns true, or the wait time expires, checking at the given check interval.
        /// </summary>
        /// <param name="action">An action that evaluates to true or false.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForTrue(Func<bool> action, TimeSpan waitTime, TimeSpan checkInterval)
        {
            var passed = WaitForBoolState(action, true, waitTime, checkInterval);
            return passed;
        }

        /// <summary>
        ///     Wait while the given action returns false, or the wait time expires, checking at one second intervals.
        /// </summary>
        /// <param name="action">An action that evaluates to true or false.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForFalse(Func<bool> action, TimeSpan waitTime)
        {
            var passed = WaitForBoolState(action, false, waitTime);
            return passed;
        }

        /// <summary>
        ///     Wait while the given action returns false, or the wait time expires, checking at the given check interval.
        /// </summary>
        /// <param name="action">An action that evaluates to true or false.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForFalse(Func<bool> action, TimeSpan waitTime, TimeSpan checkInterval)
        {
            var passed = WaitForBoolState(action, false, waitTime, checkInterval);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at one
        ///     second intervals. The state comparison is ordinal and case insensitive.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value, string target, TimeSpan waitTime)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at the
        ///     given check interval. The state comparison is ordinal and case insensitive.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value, string target, TimeSpan waitTime, TimeSpan checkInterval)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, checkInterval);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at one
        ///     second intervals. The state comparison uses the specified <see cref="StringMatch" />  and is case insensitive.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="match">The matching behavior.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value, string target, StringMatch match, TimeSpan waitTime)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, match: match);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at the given
        ///     check interval. The state comparison uses the specified <see cref="StringMatch" />  and is case insensitive.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="match">The matching behavior.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value,
                                     string target,
                                     StringMatch match,
                                     TimeSpan waitTime,
                                     TimeSpan checkInterval)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, checkInterval, match);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at one
        ///     second intervals. The state comparison uses the specified <see cref="StringComparison" />.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="comparison">The string comparison rules.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value, string target, StringComparison comparison, TimeSpan waitTime)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, comparison: comparison);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at the given
        ///     check interval. The state comparison uses the specified <see cref="StringComparison" />.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="comparison">The string comparison rules.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value,
                                     string target,
                                     StringComparison comparison,
                                     TimeSpan waitTime,
                                     TimeSpan checkInterval)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, checkInterval, comparison: comparison);
            return passed;
        }

        /// <summary>
        ///     Wait while the current value equals the target value, or the wait time expires, checking at one
        ///     second intervals. The state comparison uses the specified <see cref="StringMatch" /> and <see cref="StringComparison" />.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="match">The matching behavior.</param>
        /// <param name="comparison">The string comparison rules.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value,
                                     string target,
                                     StringMatch match,
                                     StringComparison comparison,
                                     TimeSpan waitTime)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, match: match, comparison: comparison);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the target state, or the wait time expires, checking at the given
        ///     check interval. The state comparison uses the specified <see cref="StringMatch" />  and <see cref="StringComparison" />.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="target">The value to compare against.</param>
        /// <param name="match">The matching behavior.</param>
        /// <param name="comparison">The string comparison rules.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals(Func<string> value,
                                     string target,
                                     StringMatch match,
                                     StringComparison comparison,
                                     TimeSpan waitTime,
                                     TimeSpan checkInterval)
        {
            var passed = WaitForStringMatchState(value, target, true, waitTime, checkInterval, match, comparison);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the original state, or the wait time expires, checking at one
        ///     second intervals. The state comparison is ordinal and case insensitive.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="original">The original value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForChange(Func<string> value, string original, TimeSpan waitTime)
        {
            var passed = WaitForStringMatchState(value, original, false, waitTime);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the original state, or the wait time expires, checking at the
        ///     given check interval. The state comparison is ordinal and case insensitive.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="original">The original value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForChange(Func<string> value, string original, TimeSpan waitTime, TimeSpan checkInterval)
        {
            var passed = WaitForStringMatchState(value, original, false, waitTime, checkInterval);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the original state, or the wait time expires, checking at one
        ///     second intervals. The state comparison uses the specified <see cref="StringComparison" />.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="original">The original value.</param>
        /// <param name="comparison">The string comparison rules.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForChange(Func<string> value, string original, StringComparison comparison, TimeSpan waitTime)
        {
            var passed = WaitForStringMatchState(value, original, false, waitTime, comparison: comparison);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the original state, or the wait time expires, checking at the
        ///     given check interval. The state comparison uses the specified <see cref="StringComparison" />.
        /// </summary>
        /// <param name="value">The current value.</param>
        /// <param name="original">The original value.</param>
        /// <param name="comparison">The string comparison rules.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForChange(Func<string> value,
                                     string original,
                                     StringComparison comparison,
                                     TimeSpan waitTime,
                                     TimeSpan checkInterval)
        {
            var passed = WaitForStringMatchState(value,
                                                 original,
                                                 false,
                                                 waitTime,
                                                 checkInterval,
                                                 comparison: comparison);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state equals the target state, or the wait time expires, checking at one
        ///     second intervals.
        /// </summary>
        /// <typeparam name="T">The type of state value.</typeparam>
        /// <param name="value">The current value.</param>
        /// <param name="target">The target value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals<T>(Func<T> value, T target, TimeSpan waitTime)
           where T : struct
        {
            var passed = WaitForStructMatchState(value, target, true, waitTime);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state equals the target state, or the wait time expires, checking at the
        ///     given check interval.
        /// </summary>
        /// <typeparam name="T">The type of state value.</typeparam>
        /// <param name="value">The current value.</param>
        /// <param name="target">The target value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForEquals<T>(Func<T> value, T target, TimeSpan waitTime, TimeSpan checkInterval)
           where T : struct
        {
            var passed = WaitForStructMatchState(value, target, true, waitTime, checkInterval);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the original state, or the wait time expires, checking at one
        ///     second intervals.
        /// </summary>
        /// <typeparam name="T">The type of state value.</typeparam>
        /// <param name="value">The current value.</param>
        /// <param name="original">The original value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForChange<T>(Func<T> value, T original, TimeSpan waitTime)
           where T : struct
        {
            var passed = WaitForStructMatchState(value, original, false, waitTime);
            return passed;
        }

        /// <summary>
        ///     Wait while the current state matches the original state, or the wait time expires, checking at the
        ///     given check interval.
        /// </summary>
        /// <typeparam name="T">The type of state value.</typeparam>
        /// <param name="value">The current value.</param>
        /// <param name="original">The original value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>True or false, depending on whether the condition was met.</returns>
        public static bool ForChange<T>(Func<T> value, T original, TimeSpan waitTime, TimeSpan checkInterval)
           where T : struct
        {
            var passed = WaitForStructMatchState(value, original, false, waitTime, checkInterval);
            return passed;
        }

        ///<summary>
        /// Waits for the state value to not be null.
        /// </summary>
        /// <typeparam name="T">The type of state value.</typeparam>
        /// <param name="value">The current value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <returns>The newly not null state value.</returns>
        public static T ForNotNull<T>(Func<T> value, TimeSpan waitTime)
           where T : class
        {
            var result = WaitForNotNull(value, waitTime);
            return result;
        }

        ///<summary>
        /// Waits for the state value to not be null.
        /// </summary>
        /// <typeparam name="T">The type of state value.</typeparam>
        /// <param name="value">The current value.</param>
        /// <param name="waitTime">The time to wait.</param>
        /// <param name="checkInterval">The time to wait between checks. Must be greater than zero.</param>
        /// <returns>The newly not null state value.</returns>
        public static T ForNotNull<T>(Func<T> value, TimeSpan waitTime, TimeSpan checkInterval)
           where T : class
        {
            var result = WaitForNotNull(value, waitTime, checkInterval);
            return result;
        }

        private static bool WaitForBoolState(Func<bool> action, bool target, TimeSpan waitTime,
            TimeSpan? checkInterval = null)
        {
            if (action == null)
            {
                throw new ArgumentNullException(nameof(action));
            }

            // Item2 is dropped, so the caller learns only whether the state was reached in time.
            var result = WaitForState(action, value => value == target, waitTime, checkInterval);
            return result.Item1;
        }

        private static bool WaitForStringMatchState(Func<string> value,
                                                    string target,
                                                    bool shouldMatch,
                                                    TimeSpan waitTime,
                                                    TimeSpan? checkInterval = null,
                                                    StringMatch match = StringMatch.Exact,
                                                    StringComparison comparison = StringComparison.OrdinalIgnoreCase)
        {
            if (value == null)
            {
                throw new ArgumentNullException(nameof(value));
            }

            // target is passed as the value to test and current as the input to search. For
            // Contains, this means the polled text must contain target. For Regex, target is the
            // pattern.
            var result = WaitForState(value,
                                      current => StringMatcher.IsMatch(target, current, match, comparison) ==
                                                 shouldMatch,
                                      waitTime,
                                      checkInterval);
            return result.Item1;
        }

        private static bool WaitForStructMatchState<T>(Func<T> value, T other, bool shouldMatch, TimeSpan waitTime,
            TimeSpan? checkInterval = null)
           where T : struct
        {
            if (value == null)
            {
                throw new ArgumentNullException(nameof(value));
            }

            // T is constrained to a struct, so Equals is value equality. A boxing Equals(object)
            // on a custom struct without an override compares fields by reflection.
            var result = WaitForState(value, thing => thing.Equals(other) == shouldMatch, waitTime, checkInterval);
            return result.Item1;
        }

        private static T WaitForNotNull<T>(Func<T> value, TimeSpan waitTime, TimeSpan? checkInterval = null) where T : class
        {
            if (value == null)
            {
                throw new ArgumentNullException(nameof(value));
            }

            var result = WaitForState(value, thing => thing != null, waitTime, checkInterval);
            // On timeout this returns the result of one last poll, which may still be null.
            // Callers must check it.
            return result.Item2;
        }

        /// <summary>
        /// Item1 tells whether the desired state was seen before the deadline. Item2 is the last
        /// value polled.
        /// </summary>
        private static Tuple<bool, T> WaitForState<T>(Func<T> state, Func<T, bool> isDesired, TimeSpan waitTime,
            TimeSpan? checkInterval)
        {
            if (waitTime <= TimeSpan.Zero)
            {
                throw new ArgumentOutOfRangeException(nameof(waitTime), waitTime,
                    "Wait time must be greater than zero.");
            }

            // A null interval is allowed, because a lifted comparison with null is false. It then
            // takes the one-second default below.
            if (checkInterval <= TimeSpan.Zero)
            {
                throw new ArgumentOutOfRangeException(nameof(checkInterval), checkInterval,
                    "Check interval must be greater than zero.");
            }

            // The deadline uses UTC, so changes in local time or daylight saving do not stretch or
            // cut the wait.
            var endTime = DateTime.UtcNow + waitTime;
            var waitInterval = checkInterval ?? TimeSpan.FromSeconds(1);

            // The state is polled at least once, because waitTime is positive. A poll that runs
            // longer than the time left is not cut short, so the total time can exceed waitTime by
            // up to one poll plus one sleep.
            while (DateTime.UtcNow < endTime)
            {
                var current = state();
                var isState = isDesired(current);
                if (isState)
                {
                    return Tuple.Create(true, current);
                }

                // The sleep can overshoot the deadline by up to one interval before the loop
                // checks the clock again.
                Thread.Sleep(waitInterval);
            }

            // After the deadline the state is read once more, and this read may itself have
            // reached the desired state. Item1 is still false here.
            return Tuple.Create(false, state());
        }
    }
}
