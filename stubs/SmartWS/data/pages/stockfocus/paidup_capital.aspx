<html>
<head><title>Stock Focus: Paid Up Capital/Par Change {symbol}</title></head>
<body>
<h1>Paid Up Capital/Par Change: {symbol}</h1>
<p>The par value and the paid-up capital (baht) after each change.</p>
<table>
{paidup_capital}</table>
</body>
</html>
