// The signature pad of sign.aspx (missing from the first commit; written from its callers):
// a canvas whose strokes a script writes into a hidden form field in the signature code format
// that AySignature parses ("{width=Wheight=Hcaptured=y:M:d:h:m:s}X x,y x,y ...X x,y ...").
using System.Web.UI;
using System.Web.UI.WebControls;

namespace GarroNexMBI
{
    public class SignatureCapture : WebControl
    {
        /// <summary>Name of the form field that carries the signature code.</summary>
        public const string SigWebSignature = "sigWebSignature";

        public int PadWidth { get; set; } = 300;
        public int PadHeight { get; set; } = 100;

        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<canvas id=\"sigpad\" width=\"" + PadWidth + "\" height=\"" + PadHeight + "\" style=\"border:1px solid #000;touch-action:none\"></canvas>");
            w.Write("<input type=\"hidden\" id=\"" + SigWebSignature + "\" name=\"" + SigWebSignature + "\" value=\"\" />");
            w.Write(@"<script type=""text/javascript"">
(function(){var c=document.getElementById('sigpad'),f=document.getElementById('" + SigWebSignature + @"'),x=c.getContext('2d'),s='',down=false;
function p(e){var r=c.getBoundingClientRect(),t=e.touches?e.touches[0]:e;return Math.round(t.clientX-r.left)+','+Math.round(t.clientY-r.top);}
function head(){var d=new Date();return '{width='+c.width+'height='+c.height+'captured='+d.getFullYear()+':'+(d.getMonth()+1)+':'+d.getDate()+':'+d.getHours()+':'+d.getMinutes()+':'+d.getSeconds()+'}';}
function start(e){down=true;s+='X'+p(e);var q=p(e).split(',');x.beginPath();x.moveTo(q[0],q[1]);e.preventDefault();}
function move(e){if(!down)return;var v=p(e);s+=' '+v;var q=v.split(',');x.lineTo(q[0],q[1]);x.stroke();f.value=head()+s;e.preventDefault();}
function end(){down=false;}
c.addEventListener('mousedown',start);c.addEventListener('mousemove',move);window.addEventListener('mouseup',end);
c.addEventListener('touchstart',start);c.addEventListener('touchmove',move);c.addEventListener('touchend',end);})();
</script>");
        }
    }
}
