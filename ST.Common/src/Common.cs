/*
 * Holds shared definitions: a parameterless download-finished callback type, the paper and
 * exercise type codes with display names in Description attributes, and the window-state names as
 * string constants.
 */
using System;
using System.ComponentModel;

namespace ST.Common
{
    public delegate void DownloadFinishedHandler();

    /// <summary>
    /// Every member has an explicit value, so reordering members keeps the numeric codes that
    /// numbers cast to PaperTypes resolve to.
    /// </summary>
    public enum PaperTypes
    {
        [Description("单词跟读")]
        Word = 4,
        [Description("单词纠音")]
        WordMispron = 405,
        [Description("单词背读")]
        WordRecite = 401,
        [Description("单词默写")]
        WordWrite = 403,
        [Description("音标读词")]
        SoundMark = 402,
        [Description("口语对话")]
        SpokenDialog = 6,
        [Description("背课文")]
        ReciteText = 413,
        [Description("句子跟读")]
        Pred = 5,
        [Description("句子纠音")]
        PredMispron = 415,
        [Description("模拟试卷")]
        SimulatePaper = 2,
        [Description("专项训练")]
        SpecialExercise = 3,
        [Description("音标学习")]
        PhoneticLearn = 7,
        [Description("课文朗读")]
        ReadTheText = 411,
    }
    /// <summary>
    /// These constants match the names of the Normal, Minimized and Maximized window states.
    /// </summary>
    public struct WindowStateType
    {
        public const String Normal = "Normal";
        public const String Minimized = "Minimized";
        public const String Maximized = "Maximized";
    }
}
