// Stand-in for the client SDK's NaturalSortString: text that sorts in natural order, so that numbers
// inside the text compare by their value ("Camera 2" before "Camera 10").
using System;

namespace Zenvito.Client.Sources.Core
{
    public sealed class NaturalSortString : IComparable, IComparable<NaturalSortString>
    {
        private readonly string _text;

        public NaturalSortString(string text)
        {
            _text = text ?? string.Empty;
        }

        public static explicit operator NaturalSortString(string text)
        {
            return new NaturalSortString(text);
        }

        public int CompareTo(NaturalSortString other)
        {
            if (other == null)
                return 1;
            string a = _text, b = other._text;
            int i = 0, j = 0;
            while (i < a.Length && j < b.Length)
            {
                bool digitA = char.IsDigit(a[i]), digitB = char.IsDigit(b[j]);
                int endA = Run(a, i, digitA), endB = Run(b, j, digitB);
                string runA = a.Substring(i, endA - i), runB = b.Substring(j, endB - j);
                int result;
                if (digitA && digitB)
                {
                    string numberA = runA.TrimStart('0'), numberB = runB.TrimStart('0');
                    result = numberA.Length != numberB.Length
                        ? numberA.Length.CompareTo(numberB.Length)
                        : string.CompareOrdinal(numberA, numberB);
                }
                else
                {
                    result = string.Compare(runA, runB, StringComparison.CurrentCultureIgnoreCase);
                }
                if (result != 0)
                    return result;
                i = endA;
                j = endB;
            }
            return (a.Length - i).CompareTo(b.Length - j);
        }

        public int CompareTo(object obj)
        {
            return CompareTo(obj as NaturalSortString);
        }

        private static int Run(string text, int start, bool digits)
        {
            int end = start;
            while (end < text.Length && char.IsDigit(text[end]) == digits)
                end++;
            return end;
        }

        public override string ToString()
        {
            return _text;
        }
    }
}
