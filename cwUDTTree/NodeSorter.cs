/*
 * Orders tree nodes for a WinForms TreeView sort, comparing them by display text or by Tag string.
 * By display text, comparison is either plain string order or, when ByNumber is set, prefix then
 * trailing number via SplitRefDes. The Reverse flag negates every result. Reverse and ByNumber
 * come from the constructor; CompareType defaults to Name until set.
 */
using DevComponents.DotNetBar;
using System;
using System.Collections;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace cwUDTTree;

/// <summary>
/// The fixed Guid attribute gives the class a stable identity for COM interop.
/// </summary>
[Guid("813927F5-731C-3347-8F43-C62465795F57")]
public class NodeSorter : IComparer
{
    public enum CompareTypeEnum
    {
        Name,
        Tag
    }

    private CompareTypeEnum mCompareType;

    private bool mReverse;

    private bool mByNumber;

    public NodeSorter(bool Reverse, bool ByNumber)
    {
        this.Reverse = Reverse;
        this.ByNumber = ByNumber;
    }

    public int Compare(object x, object y)
    {
        TreeNode treeNode = (TreeNode)x;
        TreeNode treeNode2 = (TreeNode)y;
        int num = 0;
        // Only x's ancestry is checked: nodes at the root or first level compare equal, so they
        // keep their order.
        if (treeNode.Parent == null)
        {
            return 0;
        }

        if (treeNode.Parent.Parent == null)
        {
            return 0;
        }

        switch (CompareType)
        {
            case CompareTypeEnum.Name:
                // Numeric mode orders "C2" before "C10", whereas plain text comparison puts "C10"
                // first.
                if (ByNumber)
                {
                    string prefix = "";
                    string prefix2 = "";
                    int number = 0;
                    int number2 = 0;
                    SplitRefDes(treeNode.Text, ref prefix, ref number);
                    SplitRefDes(treeNode2.Text, ref prefix2, ref number2);
                    num = prefix.CompareTo(prefix2);
                    if (num == 0)
                    {
                        num = number.CompareTo(number2);
                    }
                    break;
                }
                num = treeNode.Text.CompareTo(treeNode2.Text);
                break;
            case CompareTypeEnum.Tag:
                // Convert.ToString turns a null Tag into an empty string, so untagged nodes sort
                // before tagged ones.
                num = Convert.ToString(treeNode.Tag).CompareTo(Convert.ToString(treeNode2.Tag));
                break;
        }

        if (Reverse)
        {
            num = -num;
        }

        return num;
    }

    /// <summary>
    /// Splits text into a non-digit prefix and a trailing integer, e.g. "R12" gives prefix "R" and
    /// number 12. With all digits, the prefix is empty and the whole string is parsed. With no
    /// digits, parsing "" fails and number keeps the caller's value of 0. Parse or overflow
    /// failures are swallowed in the same way.
    /// </summary>
    private void SplitRefDes(string stringIn, ref string prefix, ref int number)
    {
        char[] trimChars = new char[10] { '1', '2', '3', '4', '5', '6', '7', '8', '9', '0' };
        prefix = stringIn.TrimEnd(trimChars);
        string s;
        if (!string.IsNullOrEmpty(prefix))
        {
            s = stringIn.Replace(prefix, "");
        }
        else
        {
            s = stringIn;
        }

        try
        {
            number = Convert.ToInt32(s);
        }
        catch
        {
        }
    }

    public bool ByNumber
    {
        get => mByNumber;
        set => mByNumber = value;
    }

    public bool Reverse
    {
        get => mReverse;
        set => mReverse = value;
    }

    public CompareTypeEnum CompareType
    {
        get => mCompareType;
        set => mCompareType = value;
    }
}
