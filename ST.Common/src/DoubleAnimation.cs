/*
 * Moves a number from a start value to an end value in 40 ms steps, reporting each value through a
 * callback. BeginAnimation fills an array of step values, then a new thread passes them to
 * SetValue in order and raises Completed, so both callbacks run off the calling thread.
 */
using System;
using System.Linq;

/// <summary>
/// 需求
/// 1.可以将一个数值从X动态的变化到Y，动画时间可以设置
/// 使用场景：分数的显示
/// 2.结束有回调事件
/// 
/// 设计思路
/// 1.定时器
/// 根据时间和间隔来设定分段，然后每隔40毫秒调用回调方法进行更新
/// 用多线程来实现
/// </summary>
namespace ST.Common
{
    public class DoubleAnimation
    {
        /// <summary>
        /// 定义一个数值的起点，一个数值的终点，一个动画的刷新时间间隔
        /// 具体的设置方法项
        /// </summary>
        public DoubleAnimation(double from,double to,int interval,Action<double> setvalue)
        {
            From = from; To = to; Interval = interval;SetValue = setvalue;
        }

        private double From { get; set; } 

        private double To { get; set; }

        private int Interval { get; set; }

        private int Segments;

        private double[] MidValues;

        private Action<double> SetValue;

        public Action Completed;

        /// <summary>
        /// 1.计算出中间值
        /// 2.调用回调函数
        /// </summary>
        public void BeginAnimation()
        {
            // Interval in milliseconds sets the step count: 200 gives 5 segments, while anything
            // under 40 gives 0, which is raised to 1 so the value jumps straight from From to To.
            Segments =  Interval / 40;
            if (Segments == 0)
            {
                Segments = 1;
            }
            MidValues = new double[Segments+1];
            MidValues[0] = From;
            MidValues[Segments] = To;
            CalcMidValues();
            new System.Threading.Thread(Fun).Start();
        }

        private void CalcMidValues()
        {
           // With From 0, To 10 and 5 segments the step is 2, giving 0, 2, 4, 6, 8, 10; the last
           // slot is set to To exactly.
           double distance = (To - From) / Segments;
            double tempValue = From;
            for (int i = 1; i < Segments; i++)
            {
                tempValue = tempValue + distance;
                MidValues[i] =  tempValue;
            }
        }

        private void Fun()
        {
            for (int i = 0; i < Segments; i++)
            {
                SetValue(MidValues[i]);
                System.Threading.Thread.Sleep(40);
            }
            SetValue(MidValues[Segments]);
            if (Completed != null)
            {
                Completed();
            }
        }

    }
}
