<html>
<head><title>Financial {symbol}</title></head>
<body>
<h1>Financial: {symbol}</h1>
<p>The quarterly results, balance sheet and cash flow (million baht), newest first.</p>
<table>
{financial}</table>
</body>
</html>
