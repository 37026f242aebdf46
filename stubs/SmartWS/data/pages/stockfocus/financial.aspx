<html>
<head><title>Financial {focus_symbol}</title></head>
<body>
<h1>Financial: {focus_symbol}</h1>
<p>The quarterly results, balance sheet and cash flow (million baht), newest first.</p>
<table>
{financial}</table>
</body>
</html>
