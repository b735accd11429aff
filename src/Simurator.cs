/*
 * Advances the allele shares of a two-gene population by one generation under selection. Callers
 * set the shares, survival rates, watched gene and stop threshold through the setters, then call
 * NextGeneration until it returns false.
 */
using System;
using System.Windows.Forms;
using System.IO;

namespace Evolution
{
	class Simurator
	{
		public enum E_Gene {A, B}
		private double pA, pB, rateA, rateB, stopRate;
		private E_Gene gene;

		public bool NextGeneration()
		{
			bool ret = false;

			double p = (gene == E_Gene.A) ? pA : pB;


			// Once the watched gene's share reaches stopRate, pA and pB stay unchanged.
			if (p < stopRate)
			{
				// Weights the genotype shares, rateA for pA²+2pApB and rateB for pB²; e.g.
				// pA=pB=0.5, rateA=1, rateB=0.5 gives 1.75, so pa=1/1.75≈0.571.
				double denominator = (rateA * (Math.Pow(pA, 2) + 2 * pA * pB) + rateB * Math.Pow(pB, 2)) * 2;
				double pa = rateA * (2 * Math.Pow(pA, 2) + 2 * pA * pB) / denominator;
				double pb = 1 - pa;

				pA = pa;
				pB = pb;

				ret = true;
			}


			return ret;
		}

		public void DrawInitialConditions(StreamWriter sw)
		{
			//初期条件を記述
			sw.WriteLine("----因子A----\n存在比" + pA.ToString() + "\n生存率" + rateA.ToString() + "\n");
			sw.WriteLine("----因子B----\n存在比" + pB.ToString() + "\n生存率" + rateB.ToString() + "\n");
		}

		public double PA { get { return pA; } set { this.pA = value;} }
		public double PB { get { return pB; } set { this.pB = value; } }
		public double RateA { set { this.rateA = value; } }
		public double RateB { set { this.rateB = value; } }
		public double StopRate { set { this.stopRate = value; } }
		public E_Gene Gene { set { this.gene = value; } }
	}
}
