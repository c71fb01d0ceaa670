/*
 * Converts a key given as text into the key code of one of four device keypads: copy, fax, PIN or
 * the general keyboard. Each public Get…Key method first calls GetId, which turns the string into
 * a DuneHardKey, then looks that id up in its own static map and returns the result. The four maps
 * are static readonly and filled once when the type initializes. Every instance shares them, and
 * nothing here writes to them, so the methods can be called in any order. A key that GetId knows
 * but the chosen map lacks makes the lookup throw rather than return a default.
 */
using System.Collections.Generic;

namespace IXVEVO.DeviceAutomation.Dune
{
    /// <summary>
    /// The four maps cover different sets of ids. The copy and fax maps hold the ten digits, Ok and
    /// Unknown. The PIN map holds only the digits and Ok, with no Unknown entry. The general map
    /// holds digits, letters, punctuation, shift, symbol mode, space and enter, and sends Ellipse
    /// and Unknown to keyUnknown, but it has no Ok entry. The general map also holds ids, such as
    /// Yen or Section, that GetId never produces, so callers cannot reach them through a string.
    /// </summary>
    internal class DuneKeywordServices
    {
        /// <summary>
        /// The map to convert id to soft key
        /// </summary>
        private static readonly Dictionary<DuneHardKey, DuneKeyCode> _CopyHardKeyMap = new Dictionary
            <DuneHardKey, DuneKeyCode>
        {
            {DuneHardKey.Zero, DuneKeyCode.key0PositiveIntegerKeypad},
            {DuneHardKey.One, DuneKeyCode.key1PositiveIntegerKeypad},
            {DuneHardKey.Two, DuneKeyCode.key2PositiveIntegerKeypad},
            {DuneHardKey.Three, DuneKeyCode.key3PositiveIntegerKeypad},
            {DuneHardKey.Four, DuneKeyCode.key4PositiveIntegerKeypad},
            {DuneHardKey.Five, DuneKeyCode.key5PositiveIntegerKeypad},
            {DuneHardKey.Six, DuneKeyCode.key6PositiveIntegerKeypad},
            {DuneHardKey.Seven, DuneKeyCode.key7PositiveIntegerKeypad},
            {DuneHardKey.Eight, DuneKeyCode.key8PositiveIntegerKeypad},
            {DuneHardKey.Nine, DuneKeyCode.key9PositiveIntegerKeypad},
            {DuneHardKey.Ok, DuneKeyCode.enterKeyPositiveIntegerKeypad},
            {DuneHardKey.Unknown, DuneKeyCode.keyUnknown}
        };

        /// <summary>
        /// The map to convert id to scan/fax key
        /// </summary>
        private static readonly Dictionary<DuneHardKey, DuneKeyCode> _FaxHardKeyMap = new Dictionary
            <DuneHardKey, DuneKeyCode>
        {
            {DuneHardKey.Zero, DuneKeyCode.key0},
            {DuneHardKey.One, DuneKeyCode.key1},
            {DuneHardKey.Two, DuneKeyCode.key2},
            {DuneHardKey.Three, DuneKeyCode.key3},
            {DuneHardKey.Four, DuneKeyCode.key4},
            {DuneHardKey.Five, DuneKeyCode.key5},
            {DuneHardKey.Six, DuneKeyCode.key6},
            {DuneHardKey.Seven, DuneKeyCode.key7},
            {DuneHardKey.Eight, DuneKeyCode.key8},
            {DuneHardKey.Nine, DuneKeyCode.key9},
            {DuneHardKey.Ok, DuneKeyCode.keyOk},
            {DuneHardKey.Unknown, DuneKeyCode.keyUnknown}
        };

        /// <summary>
        /// The map to convert id to PIN key
        /// </summary>
        private static readonly Dictionary<DuneHardKey, DuneKeyCode> _PinHardKeyMap = new Dictionary
            <DuneHardKey, DuneKeyCode>
        {
            {DuneHardKey.Zero, DuneKeyCode.key0FullKeypad},
            {DuneHardKey.One, DuneKeyCode.key1FullKeypad},
            {DuneHardKey.Two, DuneKeyCode.key2FullKeypad},
            {DuneHardKey.Three, DuneKeyCode.key3FullKeypad},
            {DuneHardKey.Four, DuneKeyCode.key4FullKeypad},
            {DuneHardKey.Five, DuneKeyCode.key5FullKeypad},
            {DuneHardKey.Six, DuneKeyCode.key6FullKeypad},
            {DuneHardKey.Seven, DuneKeyCode.key7FullKeypad},
            {DuneHardKey.Eight, DuneKeyCode.key8FullKeypad},
            {DuneHardKey.Nine, DuneKeyCode.key9FullKeypad},
            {DuneHardKey.Ok, DuneKeyCode.enterKeyFullKeypad},
        };

        /// <summary>
        /// The map to convert id to general keypad key
        /// </summary>
        private static readonly Dictionary<DuneHardKey, DuneGenericKeyCode> _GenricHardKeyMap = new Dictionary
            <DuneHardKey, DuneGenericKeyCode>
        {
            {DuneHardKey.Zero, DuneGenericKeyCode.key0},
            {DuneHardKey.One, DuneGenericKeyCode.key1},
            {DuneHardKey.Two, DuneGenericKeyCode.key2},
            {DuneHardKey.Three, DuneGenericKeyCode.key3},
            {DuneHardKey.Four, DuneGenericKeyCode.key4},
            {DuneHardKey.Five, DuneGenericKeyCode.key5},
            {DuneHardKey.Six, DuneGenericKeyCode.key6},
            {DuneHardKey.Seven, DuneGenericKeyCode.key7},
            {DuneHardKey.Eight, DuneGenericKeyCode.key8},
            {DuneHardKey.Nine, DuneGenericKeyCode.key9},
            {DuneHardKey.A, DuneGenericKeyCode.keyA},
            {DuneHardKey.B, DuneGenericKeyCode.keyB},
            {DuneHardKey.C, DuneGenericKeyCode.keyC},
            {DuneHardKey.D, DuneGenericKeyCode.keyD},
            {DuneHardKey.E, DuneGenericKeyCode.keyE},
            {DuneHardKey.F, DuneGenericKeyCode.keyF},
            {DuneHardKey.G, DuneGenericKeyCode.keyG},
            {DuneHardKey.H, DuneGenericKeyCode.keyH},
            {DuneHardKey.I, DuneGenericKeyCode.keyI},
            {DuneHardKey.J, DuneGenericKeyCode.keyJ},
            {DuneHardKey.K, DuneGenericKeyCode.keyK},
            {DuneHardKey.L, DuneGenericKeyCode.keyL},
            {DuneHardKey.M, DuneGenericKeyCode.keyM},
            {DuneHardKey.N, DuneGenericKeyCode.keyN},
            {DuneHardKey.O, DuneGenericKeyCode.keyO},
            {DuneHardKey.P, DuneGenericKeyCode.keyP},
            {DuneHardKey.Q, DuneGenericKeyCode.keyQ},
            {DuneHardKey.R, DuneGenericKeyCode.keyR},
            {DuneHardKey.S, DuneGenericKeyCode.keyS},
            {DuneHardKey.T, DuneGenericKeyCode.keyT},
            {DuneHardKey.U, DuneGenericKeyCode.keyU},
            {DuneHardKey.V, DuneGenericKeyCode.keyV},
            {DuneHardKey.W, DuneGenericKeyCode.keyW},
            {DuneHardKey.X, DuneGenericKeyCode.keyX},
            {DuneHardKey.Y, DuneGenericKeyCode.keyY},
            {DuneHardKey.Z, DuneGenericKeyCode.keyZ},
            {DuneHardKey.At, DuneGenericKeyCode.keyAt},
            {DuneHardKey.Period, DuneGenericKeyCode.keyPeriod},
            {DuneHardKey.NumberSign, DuneGenericKeyCode.keyNumberSign},
            {DuneHardKey.Asterisk, DuneGenericKeyCode.keyAsterisk},
            {DuneHardKey.Percent, DuneGenericKeyCode.keyPercent},
            {DuneHardKey.Ampersand, DuneGenericKeyCode.keyAmpersand},
            {DuneHardKey.Minus, DuneGenericKeyCode.keyMinus},
            {DuneHardKey.Plus, DuneGenericKeyCode.keyPlus},
            {DuneHardKey.ParentLeft, DuneGenericKeyCode.keyParentLeft},
            {DuneHardKey.ParentRight, DuneGenericKeyCode.keyParentRight},
            {DuneHardKey.enterKey1, DuneGenericKeyCode.enterKey1},
            {DuneHardKey.key1By21, DuneGenericKeyCode.key1By21},
            {DuneHardKey.Exclam, DuneGenericKeyCode.keyExclam},
            {DuneHardKey.DblQuote, DuneGenericKeyCode.keyQuoteDbl},
            {DuneHardKey.Lesser, DuneGenericKeyCode.keyLess},
            {DuneHardKey.Greater, DuneGenericKeyCode.keyGreater},
            {DuneHardKey.Apostrophe, DuneGenericKeyCode.keyApostrophe},
            {DuneHardKey.Colon, DuneGenericKeyCode.keyColon},
            {DuneHardKey.Semicolon, DuneGenericKeyCode.keySemicolon},
            {DuneHardKey.Slash, DuneGenericKeyCode.keySlash},
            {DuneHardKey.Question, DuneGenericKeyCode.keyQuestion},
            {DuneHardKey.SymbolMode, DuneGenericKeyCode.symbolModeKey},
            {DuneHardKey.Shift, DuneGenericKeyCode.keyShift},
            {DuneHardKey.AsciiTilde, DuneGenericKeyCode.keyAsciiTilde},
            {DuneHardKey.Agrave, DuneGenericKeyCode.keyAgrave},
            {DuneHardKey.Bar, DuneGenericKeyCode.keyBar},
            {DuneHardKey.Dot, DuneGenericKeyCode.keyDot},
            {DuneHardKey.Squareroot, DuneGenericKeyCode.keySquareroot},
            {DuneHardKey.Division, DuneGenericKeyCode.keyDivision},
            {DuneHardKey.Multiply, DuneGenericKeyCode.keyMultiply},
            {DuneHardKey.Onehalf, DuneGenericKeyCode.keyOnehalf},
            {DuneHardKey.BraceLeft, DuneGenericKeyCode.keyBraceLeft},
            {DuneHardKey.BraceRight, DuneGenericKeyCode.keyBraceRight},
            {DuneHardKey.Dollar, DuneGenericKeyCode.keyDollar},
            {DuneHardKey.Euro, DuneGenericKeyCode.keyEuro},
            {DuneHardKey.Pound, DuneGenericKeyCode.keyPound},
            {DuneHardKey.Cent, DuneGenericKeyCode.keyCent},
            {DuneHardKey.Yen, DuneGenericKeyCode.keyYen},
            {DuneHardKey.Equal, DuneGenericKeyCode.keyEqual},
            {DuneHardKey.Section, DuneGenericKeyCode.keySection},
            {DuneHardKey.BracketLeft, DuneGenericKeyCode.keyBracketLeft},
            {DuneHardKey.BracketRight, DuneGenericKeyCode.keyBracketRight},
            {DuneHardKey.enterKey2, DuneGenericKeyCode.enterKey2},
            {DuneHardKey.key2By21, DuneGenericKeyCode.key2By21},
            {DuneHardKey.UnderScore, DuneGenericKeyCode.keyUnderScore},
            {DuneHardKey.TradeMark, DuneGenericKeyCode.keyTradeMark},
            {DuneHardKey.RegisterMark, DuneGenericKeyCode.keyRegisterMark},
            {DuneHardKey.Guillemotleft, DuneGenericKeyCode.keyGuillemotleft},
            {DuneHardKey.Guillemotright, DuneGenericKeyCode.keyGuillemotright},
            {DuneHardKey.BackSlash, DuneGenericKeyCode.keyBackslash},
            {DuneHardKey.key2By22, DuneGenericKeyCode.key2By22},
            {DuneHardKey.AsciiCircum, DuneGenericKeyCode.keyAsciiCircum},
            {DuneHardKey.spaceKey, DuneGenericKeyCode.spaceKey},
            {DuneHardKey.enterKey, DuneGenericKeyCode.enterKey},
            {DuneHardKey.Ellipse, DuneGenericKeyCode.keyUnknown},
            {DuneHardKey.Unknown, DuneGenericKeyCode.keyUnknown}
        };

        /// <summary>
        /// Returns the copy keypad code for a digit, "Ok" or any unrecognized string. For example,
        /// "7" gives DuneHardKey.Seven and then key7PositiveIntegerKeypad, and "xyz" gives Unknown
        /// and then keyUnknown. A string that GetId does recognize but that is not a digit or "Ok",
        /// such as "A", yields DuneHardKey.A, which the copy map lacks, so the indexer throws
        /// KeyNotFoundException.
        /// </summary>
        public DuneKeyCode GetCopyKeyPadKey(string key)
        {
            var id = DuneHardKey.Zero;

            id = GetId(key);
            // The log call runs after the id is resolved and before the map indexer, so it comes
            // ahead of any KeyNotFoundException from that lookup.
            Logger.Debug("Fetching the id for " + key + ".");
            // The Dictionary indexer throws KeyNotFoundException when id has no entry; it does not
            // fall back to keyUnknown.
            var c = _CopyHardKeyMap[id];

            return c;
        }

        /// <summary>
        /// Get the fax keypad key code for the given key
        /// </summary>
        /// <param name="key">string</param>
        /// <returns>DuneKeyCode</returns>
        public DuneKeyCode GetFaxKeyPadKey(string key)
        {
            // Works like GetCopyKeyPadKey but maps to the plain fax and scan codes, so "0" gives
            // key0 and "Ok" gives keyOk. "Enter" resolves to DuneHardKey.enterKey, which the fax
            // map lacks, so it throws. Strings that GetId does not recognize come back as
            // keyUnknown.
            var id = DuneHardKey.Zero;

            id = GetId(key);
            Logger.Debug("Fetching the id for " + key + ".");
            // Same key set as the copy map, so any non-digit id other than Ok and Unknown throws
            // KeyNotFoundException here.
            var faxKeyCode = _FaxHardKeyMap[id];

            return faxKeyCode;
        }

        /// <summary>
        /// Uses the broadest map, which covers letters, symbols, space and enter. Because GetId
        /// folds case, "q" and "Q" both return keyQ, so this method cannot tell them apart. Both
        /// "..." and unrecognized strings return keyUnknown. "Ok" resolves to DuneHardKey.Ok, which
        /// this map lacks, so it throws; the enter key is reached with "Enter" instead.
        /// </summary>
        public DuneGenericKeyCode GetGenericPadKey(string key)
        {
            var id = DuneHardKey.Zero;

            id = GetId(key);
            Logger.Debug("Fetching the id for " + key + ".");
            // Most GetId results have an entry here; Ok is the one GetId can return that does not.
            var c = _GenricHardKeyMap[id];

            return c;
        }

        /// <summary>
        /// Returns full-keypad PIN codes, for example "5" gives key5FullKeypad and "Ok" gives
        /// enterKeyFullKeypad. The PIN map has no Unknown entry, unlike the copy and fax maps. So
        /// an unrecognized string, which GetId turns into Unknown, throws KeyNotFoundException here
        /// instead of returning keyUnknown.
        /// </summary>
        public DuneKeyCode GetPinKeyPadKey(string key)
        {
            var id = DuneHardKey.Zero;

            id = GetId(key);
            Logger.Debug("Fetching the id for " + key + ".");
            // Any id other than a digit or Ok, Unknown included, throws KeyNotFoundException.
            var c = _PinHardKeyMap[id];

            return c;
        }

        /// <summary>
        /// Get id
        /// </summary>
        public DuneHardKey GetId(string querySelector)
        {
            // Matches the whole string against fixed cases. A string switch in C# compares by
            // ordinal equality, so leading or trailing spaces, or extra characters, fall through
            // to Unknown. A null argument matches no case and also lands in default, as does the
            // empty string.
            var id = DuneHardKey.Zero;

            // Each case sets id and breaks. Cases are grouped only where two strings share one id.
            switch (querySelector)
            {
                // The digit cases are single characters, so "10" is not read as two keys and
                // returns Unknown.
                case "0":
                    id = DuneHardKey.Zero;
                    break;
                case "1":
                    id = DuneHardKey.One;
                    break;
                case "2":
                    id = DuneHardKey.Two;
                    break;
                case "3":
                    id = DuneHardKey.Three;
                    break;
                case "4":
                    id = DuneHardKey.Four;
                    break;
                case "5":
                    id = DuneHardKey.Five;
                    break;
                case "6":
                    id = DuneHardKey.Six;
                    break;
                case "7":
                    id = DuneHardKey.Seven;
                    break;
                case "8":
                    id = DuneHardKey.Eight;
                    break;
                case "9":
                    id = DuneHardKey.Nine;
                    break;
                // Upper and lower case letters share one id, so the case of a letter is lost
                // before any map lookup.
                case "A":
                case "a":
                    id = DuneHardKey.A;
                    break;
                case "B":
                case "b":
                    id = DuneHardKey.B;
                    break;
                case "C":
                case "c":
                    id = DuneHardKey.C;
                    break;
                case "D":
                case "d":
                    id = DuneHardKey.D;
                    break;
                case "E":
                case "e":
                    id = DuneHardKey.E;
                    break;
                case "F":
                case "f":
                    id = DuneHardKey.F;
                    break;
                case "G":
                case "g":
                    id = DuneHardKey.G;
                    break;
                case "H":
                case "h":
                    id = DuneHardKey.H;
                    break;
                case "I":
                case "i":
                    id = DuneHardKey.I;
                    break;
                case "J":
                case "j":
                    id = DuneHardKey.J;
                    break;
                case "K":
                case "k":
                    id = DuneHardKey.K;
                    break;
                case "L":
                case "l":
                    id = DuneHardKey.L;
                    break;
                case "M":
                case "m":
                    id = DuneHardKey.M;
                    break;
                case "N":
                case "n":
                    id = DuneHardKey.N;
                    break;
                case "O":
                case "o":
                    id = DuneHardKey.O;
                    break;
                case "P":
                case "p":
                    id = DuneHardKey.P;
                    break;
                case "Q":
                case "q":
                    id = DuneHardKey.Q;
                    break;
                case "R":
                case "r":
                    id = DuneHardKey.R;
                    break;
                case "S":
                case "s":
                    id = DuneHardKey.S;
                    break;
                case "T":
                case "t":
                    id = DuneHardKey.T;
                    break;
                case "U":
                case "u":
                    id = DuneHardKey.U;
                    break;
                case "V":
                case "v":
                    id = DuneHardKey.V;
                    break;
                case "W":
                case "w":
                    id = DuneHardKey.W;
                    break;
                case "X":
                case "x":
                    id = DuneHardKey.X;
                    break;
                case "Y":
                case "y":
                    id = DuneHardKey.Y;
                    break;
                case "Z":
                case "z":
                    id = DuneHardKey.Z;
                    break;
                // Each punctuation case is the single character itself. The enum name decides the
                // key; the symbol's Unicode name plays no part.
                case "@":
                    id = DuneHardKey.At;
                    break;
                case "#":
                    id = DuneHardKey.NumberSign;
                    break;
                case "%":
                    id = DuneHardKey.Percent;
                    break;
                case "&":
                    id = DuneHardKey.Ampersand;
                    break;
                case "*":
                    id = DuneHardKey.Asterisk;
                    break;
                case "-":
                    id = DuneHardKey.Minus;
                    break;
                case "=":
                    id = DuneHardKey.Equal;
                    break;
                case "(":
                    id = DuneHardKey.ParentLeft;
                    break;
                case ")":
                    id = DuneHardKey.ParentRight;
                    break;
                case "!":
                    id = DuneHardKey.Exclam;
                    break;
                // This literal is one double-quote character, escaped inside the C# string.
                case "\"":
                    id = DuneHardKey.DblQuote;
                    break;
                case "<":
                    id = DuneHardKey.Lesser;
                    break;
                case ">":
                    id = DuneHardKey.Greater;
                    break;
                case "'":
                    id = DuneHardKey.Apostrophe;
                    break;
                case ";":
                    id = DuneHardKey.Semicolon;
                    break;
                case ":":
                    id = DuneHardKey.Colon;
                    break;
                case "/":
                    id = DuneHardKey.Slash;
                    break;
                case "?":
                    id = DuneHardKey.Question;
                    break;
                // Named keys such as "SymbolModeKey", "key1By21", "key2By21" and "keyshift" must
                // match exactly, including case. "KeyShift" or "keyShift" would return Unknown.
                case "SymbolModeKey":
                    id = DuneHardKey.SymbolMode;
                    break;
                case "key1By21":
                    id = DuneHardKey.key1By21;
                    break;
                case "key2By21":
                    id = DuneHardKey.key2By21;
                    break;
                case "keyshift":
                    id = DuneHardKey.Shift;
                    break;
                // "." maps to Period. The general map also has a separate Dot id, which no case
                // here produces.
                case ".":
                    id = DuneHardKey.Period;
                    break;
                case "~":
                    id = DuneHardKey.AsciiTilde;
                    break;
                case "`":
                    id = DuneHardKey.Agrave;
                    break;
                case "|":
                    id = DuneHardKey.Bar;
                    break;
                case "{":
                    id = DuneHardKey.BraceLeft;
                    break;
                case "}":
                    id = DuneHardKey.BraceRight;
                    break;
                case "$":
                    id = DuneHardKey.Dollar;
                    break;
                case "[":
                    id = DuneHardKey.BracketLeft;
                    break;
                case "]":
                    id = DuneHardKey.BracketRight;
                    break;
                case "_":
                    id = DuneHardKey.UnderScore;
                    break;
                // "<<" and ">>" are compared as whole two-character strings. A single "<" or ">"
                // hits the Lesser or Greater case instead.
                case "<<":
                    id = DuneHardKey.Guillemotleft;
                    break;
                case ">>":
                    id = DuneHardKey.Guillemotright;
                    break;
                // The literal is one backslash character, escaped.
                case "\\":
                    id = DuneHardKey.BackSlash;
                    break;
                // Three periods give Ellipse, which the general map turns into keyUnknown. The
                // copy, fax and PIN maps have no Ellipse entry, so those methods throw for it.
                case "...":
                    id = DuneHardKey.Ellipse;
                    break;
                case "^":
                    id = DuneHardKey.AsciiCircum;
                    break;
                case "+":
                    id = DuneHardKey.Plus;
                    break;
                // "€" is the only currency sign besides "$" matched here. Other currency signs,
                // such as the pound or yen sign, fall to default.
                case "€":
                    id = DuneHardKey.Euro;
                    break;
                // A single space character gives spaceKey. Two spaces or a tab fall to default.
                case " ":
                    id = DuneHardKey.spaceKey;
                    break;
                // "Ok" and "Enter" give different ids: Ok has entries in the copy, fax and PIN
                // maps, while enterKey has one only in the general map. "OK" or "ok" do not match
                // and return Unknown.
                case "Ok":
                    id = DuneHardKey.Ok;
                    break;
                case "Enter":
                    id = DuneHardKey.enterKey;
                    break;
                // Every string not listed above, null and empty included, becomes Unknown. The
                // copy, fax and general maps turn Unknown into keyUnknown, while the PIN map has
                // no entry for it.
                default:
                    id = DuneHardKey.Unknown;
                    break;
            }
            // The returned id is not checked against any map, so each caller's own map decides
            // whether it is accepted.
            return id;
        }
    }
}
