using System;
using System.Collections.Generic;

using System.Windows.Forms;
namespace A
{
    internal class U
    {
        static internal Dictionary<string, Int32> A;
        static internal Dictionary<string, Int32> B;
        static internal Dictionary<string, Int32> C;
        static internal Dictionary<string, Int32> D;
        static internal Dictionary<string, Int32> E;
        static internal Dictionary<string, Int32> F;
        static internal Dictionary<string, Int32> G;
        static internal Dictionary<string, Int32> H;
        static internal Dictionary<string, Int32> I;
        static internal Dictionary<string, Int32> J;
        static internal Dictionary<string, Int32> K;
        static internal Dictionary<string, Int32> L;
        static internal Dictionary<string, Int32> M;
        static internal Dictionary<string, Int32> N;
        static internal Dictionary<string, Int32> O;
        static internal Dictionary<string, Int32> P;
        static internal Dictionary<string, Int32> Q;
        static internal Dictionary<string, Int32> R;
        static internal Dictionary<string, Int32> S;
        static internal Dictionary<string, Int32> T;
        static internal Dictionary<string, Int32> UA;
        static internal Dictionary<string, Int32> V;
        static internal Dictionary<string, Int32> W;
        static internal Dictionary<string, Int32> X;
        static internal Dictionary<string, Int32> Y;
        static internal Dictionary<string, Int32> Z;
        static internal Dictionary<string, Int32> AB;
        static internal Dictionary<string, Int32> BB;
        static internal Dictionary<string, Int32> CB;
        static internal Dictionary<string, Int32> DB;
        static internal Dictionary<string, Int32> EB;
        static internal Dictionary<string, Int32> FB;
        static internal Dictionary<string, Int32> GB;
        static internal Dictionary<string, Int32> HB;
        static internal Dictionary<string, Int32> IB;
    }
}
