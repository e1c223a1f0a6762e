/*
 * Picks the weakest phoneme of the weakest content word in a sentence score and reports it
 * together with a matching entry from the global PaperMisprons list. Every threshold is checked
 * against scores multiplied by m_conversion. The sentence needs an integrity of at least 85, the
 * word a score under 90, and the phoneme a score of at most 85. If any check or lookup fails, no
 * callback is made. Any exception, for example from indexing an empty word_parts or phoneme list,
 * is logged and also ends without a callback.
 */
using Newtonsoft.Json;
using ST.Common.StaticValues;
using ST.Common.ToolsHelper;
using ST.Common.WebApi;
using ST.Models.Api;
using ST.Models.Paper;
using ST.Models.Score;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ST.Common.Diagnosis
{
    /// <summary>
    /// 句子得分诊断
    /// </summary>
    public class SentencesDiagnosisWork
    {
        private List<WordsItem> m_wordsList;
        private int m_conversion = 1;
        /// <summary>
        /// Example: with conversion 100, a raw integrity of 0.8 becomes 80 and stops the diagnosis;
        /// with the default of 1, scores are compared as they are.
        /// </summary>
        public SentencesDiagnosisWork(ScoreRoot scoreRoot, Action<WordsItem, Phonics, PaperMispron> callBack,int conversion = 1)
        {
            try
            {
                m_conversion = conversion;
                //小于85分不进行处理
                if (scoreRoot.result.integrity * m_conversion < 85)
                {
                    return;
                }


                string json = JsonConvert.SerializeObject(scoreRoot.result.words);
                m_wordsList = JsonHelper.FromJson<List<WordsItem>>(json);

                if (m_wordsList == null)
                    return;

                if (m_wordsList.Count <= 0)
                    return;

                // Candidates score below 90 (a missing score counts as 0) and are not functional
                // words; the lowest score wins, a missing score again counting as 0 in the
                // ordering.
                var targetWord = m_wordsList.Where(w => (w.scores?.overall ?? 0f) * m_conversion < 90).Where(w => !FunctionalWord.FunctionalWords.Contains(w.word_parts[0].part)).OrderBy(w => w.scores?.overall ?? 0f).FirstOrDefault() as WordsItem;
                // Null when every word is a functional word or scores at least 90 after scaling.
                if (targetWord == null)
                    return;

                // This is the lowest-scoring phoneme of the chosen word.
                var targetPhonic = targetWord.phonics.OrderBy(w => w.overall).FirstOrDefault() as Phonics;
                if (targetPhonic == null) return;


                // Example: a scaled score of 85 continues, and 86 stops.
                if (targetPhonic.overall * m_conversion > 85)
                {
                    return;
                }

                GeneratePaperMisprons();

                if (GlobalUser.PaperMisprons == null)
                    return;

                // The match is on the phoneme's first symbol and a content_type of 2.
                var paperMispron = GlobalUser.PaperMisprons.FirstOrDefault(p => p.target_phonetic == targetPhonic.phoneme[0] && p.content_type == 2) as PaperMispron;
                if (paperMispron == null) return;

                // The phoneme's position within the word is stored on the shared global entry for
                // later readers.
                paperMispron.PredOffset = targetWord.phonics.IndexOf(targetPhonic);

                if (callBack != null)
                    callBack(targetWord, targetPhonic, paperMispron);
            }
            catch (Exception ex)
            {
                Framework.Logging.Log4NetHelper.Error("SentencesDiagnosisWork初始化失败:", ex);
            }

        }
        /// <summary>
        /// Same lazy download as in PhonemeDiagnosisWork: nothing is fetched once the list exists,
        /// and a failed request leaves it null so a later call tries again.
        /// </summary>
        private void GeneratePaperMisprons()
        {
            if (GlobalUser.PaperMisprons != null)
                return;

            var type = ApiType.GetPaperMisprons;
            var respCode = WebApiProxy.GetHtmlRespInfo(type, GlobalUser.USER.Token);
            if (respCode.retCode != (int)CmdAck.E_OK)
                return;

            GlobalUser.PaperMisprons = JsonHelper.FromJson<List<PaperMispron>>(respCode.retData);
        }
    }
}
