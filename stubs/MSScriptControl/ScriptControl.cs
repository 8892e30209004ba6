// Stand-in for the Microsoft Script Control (COM, MSScriptControl.ScriptControl), which is not available here.
// Holds the members Rendalor.DatabaseLibrary calls (AdapterNative.vb, CalculateUncertaintyFormula):
// Language, UseSafeSubset, AllowUI and Eval. Eval evaluates a VBScript expression for real: numbers, strings,
// True/False, ^ - * / \ Mod + - &, comparisons, Not/And/Or/Xor, parentheses and VBScript's numeric functions.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace MSScriptControl
{
    public class ScriptControl
    {
        public string Language { get; set; }
        /// <summary>
        /// UseSafeSubset and AllowUI are only stored, and Eval reads neither. The Script Control
        /// uses them to limit which objects a script may create and whether it may show dialogs
        /// such as MsgBox.
        /// </summary>
        public bool UseSafeSubset { get; set; }
        public bool AllowUI { get; set; }

        /// <summary>Evaluates a VBScript expression and returns its value (Double, String or Boolean).</summary>
        public object Eval(string expression)
        {
            // Only VBScript is evaluated. Any other Language, JScript included, and an unset
            // Language throw NotSupportedException here, whereas the Script Control also evaluates
            // JScript.
            if (!string.Equals(Language, "VBScript", StringComparison.OrdinalIgnoreCase))
                throw new NotSupportedException("Only the VBScript language is available: " + Language);
            return new VBScriptExpression(expression).Evaluate();
        }
    }

    /// <summary>Recursive-descent evaluator with VBScript's operator precedence.</summary>
    internal sealed class VBScriptExpression
    {
        private readonly string text;
        private int pos;

        public VBScriptExpression(string text) { this.text = text ?? string.Empty; }

        public object Evaluate()
        {
            object value = ParseImp();
            SkipBlanks();
            if (pos < text.Length) throw Error("Expected end of statement");
            return value;
        }

        private Exception Error(string message)
        {
            // Parse errors come out as InvalidOperationException, and division by zero as
            // DivideByZeroException. Script Control errors reach .NET callers as COMException
            // carrying the script error's number and description.
            return new InvalidOperationException(message + " at position " + (pos + 1) + ": " + text);
        }

        private void SkipBlanks()
        {
            while (pos < text.Length && char.IsWhiteSpace(text[pos])) pos++;
        }

        private bool TakeSymbol(string symbol)
        {
            SkipBlanks();
            if (string.CompareOrdinal(text, pos, symbol, 0, symbol.Length) != 0) return false;
            pos += symbol.Length;
            return true;
        }

        private bool TakeWord(string word)
        {
            SkipBlanks();
            if (pos + word.Length > text.Length) return false;
            if (string.Compare(text, pos, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) != 0) return false;
            int end = pos + word.Length;
            if (end < text.Length && (char.IsLetterOrDigit(text[end]) || text[end] == '_')) return false;
            pos = end;
            return true;
        }

        // Imp < Eqv < Xor < Or < And < Not < comparison < & < + - < Mod < \ < * / < unary - < ^
        private object ParseImp()
        {
            object left = ParseEqv();
            while (TakeWord("Imp")) { long a = ToLong(left), b = ToLong(ParseEqv()); left = FromLogical((~a) | b, left); }
            return left;
        }

        private object ParseEqv()
        {
            object left = ParseXor();
            while (TakeWord("Eqv")) { long a = ToLong(left), b = ToLong(ParseXor()); left = FromLogical(~(a ^ b), left); }
            return left;
        }

        private object ParseXor()
        {
            object left = ParseOr();
            while (TakeWord("Xor")) { object right = ParseOr(); left = FromLogical(ToLong(left) ^ ToLong(right), left, right); }
            return left;
        }

        private object ParseOr()
        {
            object left = ParseAnd();
            while (TakeWord("Or")) { object right = ParseAnd(); left = FromLogical(ToLong(left) | ToLong(right), left, right); }
            return left;
        }

        private object ParseAnd()
        {
            object left = ParseNot();
            while (TakeWord("And")) { object right = ParseNot(); left = FromLogical(ToLong(left) & ToLong(right), left, right); }
            return left;
        }

        private object ParseNot()
        {
            if (TakeWord("Not")) { object operand = ParseNot(); return FromLogical(~ToLong(operand), operand); }
            return ParseComparison();
        }

        private object ParseComparison()
        {
            object left = ParseConcat();
            while (true)
            {
                string op;
                if (TakeSymbol("<>")) op = "<>";
                else if (TakeSymbol("<=")) op = "<=";
                else if (TakeSymbol(">=")) op = ">=";
                else if (TakeSymbol("=")) op = "=";
                else if (TakeSymbol("<")) op = "<";
                else if (TakeSymbol(">")) op = ">";
                else return left;
                object right = ParseConcat();
                int c = Compare(left, right);
                switch (op)
                {
                    case "=": left = c == 0; break;
                    case "<>": left = c != 0; break;
                    case "<": left = c < 0; break;
                    case ">": left = c > 0; break;
                    case "<=": left = c <= 0; break;
                    default: left = c >= 0; break;
                }
            }
        }

        private object ParseConcat()
        {
            object left = ParseAdditive();
            while (TakeSymbol("&")) left = ToText(left) + ToText(ParseAdditive());
            return left;
        }

        private object ParseAdditive()
        {
            object left = ParseMod();
            while (true)
            {
                if (TakeSymbol("+"))
                {
                    object right = ParseMod();
                    // VBScript's + joins two strings and adds anything else.
                    left = left is string && right is string ? (object)((string)left + (string)right) : ToDouble(left) + ToDouble(right);
                }
                else if (TakeSymbol("-")) left = ToDouble(left) - ToDouble(ParseMod());
                else return left;
            }
        }

        private object ParseMod()
        {
            object left = ParseIntDivide();
            while (TakeWord("Mod"))
            {
                long b = ToLong(ParseIntDivide());
                if (b == 0) throw new DivideByZeroException("Division by zero");
                left = (double)(ToLong(left) % b);
            }
            return left;
        }

        private object ParseIntDivide()
        {
            object left = ParseMultiplicative();
            while (TakeSymbol("\\"))
            {
                long b = ToLong(ParseMultiplicative());
                if (b == 0) throw new DivideByZeroException("Division by zero");
                left = (double)(ToLong(left) / b);
            }
            return left;
        }

        private object ParseMultiplicative()
        {
            object left = ParseUnary();
            while (true)
            {
                if (TakeSymbol("*")) left = ToDouble(left) * ToDouble(ParseUnary());
                else if (TakeSymbol("/"))
                {
                    double b = ToDouble(ParseUnary());
                    if (b == 0) throw new DivideByZeroException("Division by zero");
                    left = ToDouble(left) / b;
                }
                else return left;
            }
        }

        // In VBScript negation binds less tightly than ^: -2^2 is -4.
        private object ParseUnary()
        {
            if (TakeSymbol("-")) return -ToDouble(ParseUnary());
            if (TakeSymbol("+")) return ToDouble(ParseUnary());
            return ParsePower();
        }

        private object ParsePower()
        {
            object left = ParsePrimary();
            while (TakeSymbol("^"))
            {
                // ^ is left-associative in VBScript; its right operand may carry a sign.
                object right = TakeSymbol("-") ? -ToDouble(ParsePrimary()) : (TakeSymbol("+") ? ToDouble(ParsePrimary()) : ParsePrimary());
                left = Math.Pow(ToDouble(left), ToDouble(right));
            }
            return left;
        }

        private object ParsePrimary()
        {
            SkipBlanks();
            if (pos >= text.Length) throw Error("Expected expression");
            char ch = text[pos];
            if (ch == '(')
            {
                pos++;
                object inner = ParseImp();
                if (!TakeSymbol(")")) throw Error("Expected ')'");
                return inner;
            }
            if (ch == '"') return ParseString();
            if (char.IsDigit(ch) || ch == '.') return ParseNumber();
            if (ch == '&' && pos + 1 < text.Length && char.ToUpperInvariant(text[pos + 1]) == 'H') return ParseHex();
            if (char.IsLetter(ch)) return ParseName();
            throw Error("Syntax error");
        }

        private object ParseString()
        {
            var sb = new System.Text.StringBuilder();
            pos++;
            while (true)
            {
                if (pos >= text.Length) throw Error("Unterminated string constant");
                char ch = text[pos++];
                if (ch == '"')
                {
                    if (pos < text.Length && text[pos] == '"') { sb.Append('"'); pos++; }
                    else return sb.ToString();
                }
                else sb.Append(ch);
            }
        }

        private object ParseNumber()
        {
            int start = pos;
            while (pos < text.Length && (char.IsDigit(text[pos]) || text[pos] == '.')) pos++;
            if (pos < text.Length && (text[pos] == 'e' || text[pos] == 'E'))
            {
                int save = pos;
                pos++;
                if (pos < text.Length && (text[pos] == '+' || text[pos] == '-')) pos++;
                if (pos < text.Length && char.IsDigit(text[pos])) { while (pos < text.Length && char.IsDigit(text[pos])) pos++; }
                else pos = save;
            }
            double value;
            if (!double.TryParse(text.Substring(start, pos - start), NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                throw Error("Syntax error");
            // Every number literal becomes a Double here, so Eval("1+2") gives 3.0. VBScript types
            // whole literals that fit as Integer or Long, so the Script Control returns an Integer
            // 3 there.
            return value;
        }

        private object ParseHex()
        {
            pos += 2;
            int start = pos;
            while (pos < text.Length && Uri.IsHexDigit(text[pos])) pos++;
            if (pos == start) throw Error("Syntax error");
            if (pos < text.Length && text[pos] == '&') pos++;
            // Hex literals are read as unsigned, so &HFFFF gives 65535 here. VBScript reads a hex
            // literal of up to four digits as a signed Integer, so there it gives -1.
            return (double)Convert.ToInt64(text.Substring(start, pos - start).TrimEnd('&'), 16);
        }

        private object ParseName()
        {
            int start = pos;
            while (pos < text.Length && (char.IsLetterOrDigit(text[pos]) || text[pos] == '_')) pos++;
            string name = text.Substring(start, pos - start);
            if (name.Equals("True", StringComparison.OrdinalIgnoreCase)) return true;
            if (name.Equals("False", StringComparison.OrdinalIgnoreCase)) return false;
            var args = new List<object>();
            if (TakeSymbol("("))
            {
                if (!TakeSymbol(")"))
                {
                    do { args.Add(ParseImp()); } while (TakeSymbol(","));
                    if (!TakeSymbol(")")) throw Error("Expected ')'");
                }
            }
            return CallFunction(name, args);
        }

        private object CallFunction(string name, List<object> args)
        {
            Func<int, double> arg = i =>
            {
                if (i >= args.Count) throw Error("Wrong number of arguments: '" + name + "'");
                return ToDouble(args[i]);
            };
            switch (name.ToUpperInvariant())
            {
                case "ABS": return Math.Abs(arg(0));
                case "ATN": return Math.Atan(arg(0));
                case "COS": return Math.Cos(arg(0));
                case "SIN": return Math.Sin(arg(0));
                case "TAN": return Math.Tan(arg(0));
                case "EXP": return Math.Exp(arg(0));
                case "LOG":
                    if (arg(0) <= 0) throw Error("Invalid procedure call or argument: 'Log'");
                    return Math.Log(arg(0));
                case "SQR":
                    if (arg(0) < 0) throw Error("Invalid procedure call or argument: 'Sqr'");
                    return Math.Sqrt(arg(0));
                case "INT": return Math.Floor(arg(0));
                case "FIX": return Math.Truncate(arg(0));
                case "SGN": return (double)Math.Sign(arg(0));
                case "ROUND": return Math.Round(arg(0), args.Count > 1 ? (int)arg(1) : 0, MidpointRounding.ToEven);
                case "CDBL":
                case "CSNG": return arg(0);
                // CInt and CLng here return a rounded Double with no range check. VBScript returns
                // Integer or Long and raises an overflow error outside their ranges, as for
                // CInt(40000), which this stub returns as 40000.
                case "CINT":
                case "CLNG": return Math.Round(arg(0), MidpointRounding.ToEven);
                case "CSTR": return ToText(args.Count > 0 ? args[0] : null);
                default: throw Error("Type mismatch: '" + name + "'");
            }
        }

        private static string ToText(object value)
        {
            if (value is bool) return (bool)value ? "True" : "False";
            if (value is double) return ((double)value).ToString(CultureInfo.InvariantCulture);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        private double ToDouble(object value)
        {
            if (value is double) return (double)value;
            if (value is bool) return (bool)value ? -1 : 0;   // VBScript's True is -1
            var s = value as string;
            double d;
            if (s != null && double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return d;
            if (s != null && s.Length == 0) return 0;
            throw Error("Type mismatch: '" + value + "'");
        }

        private long ToLong(object value)
        {
            return (long)Math.Round(ToDouble(value), MidpointRounding.ToEven);
        }

        // Logical operators give a Boolean when every operand is Boolean, else a number (bitwise).
        private static object FromLogical(long result, params object[] operands)
        {
            foreach (object o in operands) if (!(o is bool)) return (double)result;
            return result != 0;
        }

        private int Compare(object left, object right)
        {
            if (left is string && right is string) return string.CompareOrdinal((string)left, (string)right);
            return ToDouble(left).CompareTo(ToDouble(right));
        }
    }
}
