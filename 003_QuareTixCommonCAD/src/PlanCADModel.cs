using System.Windows.Forms;
using SlimDX;

namespace QuareTix.Common.CAD
{
    /// <summary>
    /// DXF生成错误处理方法
    /// </summary>
    public delegate void DxfGenerationErrortHandler(object sender, DxfGenerationErrorArg arg);

    /// <summary>
    /// 规划图中线段的类型
    /// </summary>
    public enum PlanLineTypes
    {
        /// <summary>
        /// Values are implicit, 0 to 2, so reordering members changes any stored or compared
        /// integers.
        /// </summary>
        SolidLine,
        DashedLine,
        DottedLine,
        // Names that 011 uses for the same three kinds of line.
        Normal = SolidLine,
        Dashed = DashedLine,
        Gestrichelt = DashedLine,
        Strich = DashedLine,
        Strokeline = DashedLine,
        Gepunktet = DottedLine,
        Pointline = DottedLine
    }
    /// <summary>
    /// 规划图中文本的对齐方式
    /// </summary>
    public enum PlanTextAlignTypes
    {
        RightAlign,
        CenterAlign,
        LeftAlign,
        // Names that 011 uses: the first three are the alignments above, the others its own.
        Rechts = RightAlign,
        AlignCenter = CenterAlign,
        AlignLeft = LeftAlign,
        BottomLeft,
        MiddleLeft,
        LeftMiddle = MiddleLeft,
        TopLeft,
        LeftTop = TopLeft,
        RechtsUnten,
        VerticalCenter
    }
    /// <summary>
    /// 打印机布局支持类型
    /// </summary>
    public enum PlanFontTypes
    { 
        /// <summary>
        /// Ordered smallest to largest, 0 to 4, so comparisons between sizes depend on this order.
        /// </summary>
        ExtraSmall,
        Small,
        Middle,
        Big,
        ExtraBig
    }
}
