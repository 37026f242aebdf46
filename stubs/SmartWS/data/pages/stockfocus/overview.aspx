<html>
<head><title>Stock Focus: Overview {symbol}</title></head>
<body>
<h1>Overview: {symbol}</h1>
<p>The company, its capital (baht), its price and per-share figures (baht), its market cap and its last quarter (million baht).</p>
<table>
{overview}</table>
</body>
</html>
